' Runs one TCP connection to a door device. A transmit timer drains per-connection high- and
' low-priority command queues. Asynchronous receives split the device's carriage-return-terminated
' replies into packets. Card reads are checked against card, reswipe, access-level, holiday and
' schedule data, and access is then granted or denied. TransmitThreadStart must run first: it
' resolves the device and starts three one-shot timers that restart themselves, a "Y" command
' opens the socket and starts a receive chain that re-arms after each non-empty chunk, and setting
' OKToTerminate makes the next transmit tick tear everything down. Timer and socket callbacks run
' on pool threads and share fields such as OKToTerminate, KeepAlive, client and the door mode
' flags without any lock.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Timers
Imports System.Threading

''' <summary>
''' One instance serves one connection number. Its own fields hold that connection's socket, timers,
''' partial receive text and door mode flags, while SubQueueHigh, SubQueueLow, ConnectionThreadTable
''' and ConnectionState are indexed by ConnectionNumber and are not declared here.
''' </summary>
Class TransmissionProcessor3500

    ' State object for receiving data from remote device.  
    Public Class StateObject
        ' Client socket.  
        Public workSocket As Socket = Nothing
        ' Size of receive buffer.  
        Public Const BufferSize As Integer = 256
        ' Receive buffer.  
        Public buffer(BufferSize) As Byte
        ' Received data string.  
        Public sb As New StringBuilder
    End Class

    ' ManualResetEvent instances signal completion. 
    Private ReadOnly connectDone As New ManualResetEvent(False)
    ''' <summary>
    ''' Time of the last unlock-schedule check. SubQueueProcessor compares it with the clock so the
    ''' schedule query runs at most about once a second rather than on every 100 ms tick.
    ''' </summary>
    Private lastScheduleCheck As DateTime = DateTime.Now
    ''' <summary>
    ''' Received text not yet processed. ReceiveCallback appends each chunk here and cuts complete
    ''' packets, ended by character 13, off the front, so a packet split across two reads is joined
    ''' before it is handled.
    ''' </summary>
    Private PreviousPackets As String = ""
    ''' <summary>
    ''' Set by every failure path, by a "Z" command, by a failed keep-alive review or by an
    ''' unconnected socket in Receive; cleared by "W" and "Y". The next transmit tick that sees it
    ''' true tears the connection down and stops restarting its timer.
    ''' </summary>
    Private OKToTerminate As Boolean
    ''' <summary>
    ''' LockDown and PassageMode follow the SOH-marked LOCKDOWN, PASSAGE and NORMAL replies from the
    ''' device; while either is set, valid cards are logged but not granted and the scheduled unlock
    ''' is not started.
    ''' </summary>
    Private LockDown As Boolean
    Private PassageMode As Boolean
    ''' <summary>
    ''' True while this instance has started the scheduled unlock (F13) for the current period; it
    ''' stops the one-second check from sending F13 again and is cleared when the period ends.
    ''' </summary>
    Private UnlockScheduleActive As Boolean
    ''' <summary>
    ''' Set and cleared by the "225" and "226" commands. While set, the one-second check does not
    ''' start the scheduled unlock; instead the first granted card during an unlock period starts
    ''' it.
    ''' </summary>
    Private FirstPersonIn As Boolean
    Private remoteEP As IPEndPoint
    Private client As Socket
    Private TransmitTimer As System.Timers.Timer
    Private KeepAliveTransmitTimer As System.Timers.Timer
    Private KeepAliveReviewTimer As System.Timers.Timer
    ''' <summary>
    ''' Set by a LOOPBACK tag and cleared by each keep-alive review; a review that finds it already
    ''' clear closes the connection.
    ''' </summary>
    Private KeepAlive As Boolean
    Private ConnectionNumber As Integer
    Private deviceIP As String
    Private devicePort As Integer
    Private deviceID As String
    ''' <summary>
    ''' "ip:port" text used as the location in connection log entries.
    ''' </summary>
    Private channelDescriptor As String
    ''' <summary>
    ''' False until the first receive callback finishes. It gates the termination and
    ''' connect-failure log entries, so those are written only after "Connection established." has
    ''' been logged.
    ''' </summary>
    Private ConnectionEstablished As Boolean
    Private disposedValue As Boolean
    '==============================================================
    Public Sub TransmitThreadStart(ByVal WorkingConnNumber As Object)
        ' The Object argument is converted with Convert.ToInt32, so a boxed Integer or its string
        ' form both work. Device ID, IP and port are resolved once here; a non-numeric port makes
        ' Convert.ToInt32 throw before any timer starts.
        Dim Access As New DataAccess
        ConnectionNumber = Convert.ToInt32(WorkingConnNumber)
        ' Reads this connection's slot in ConnectionThreadTable; ProcessHardwareCommand re-reads
        ' the same slot for every command.
        deviceID = ConnectionThreadTable(ConnectionNumber)
        deviceIP = Access.LookupIPByDeviceID(deviceID)
        Dim devicePortString As String = Access.LookupPortByDeviceID(deviceID).ToString.Trim
        devicePort = Convert.ToInt32(devicePortString)
        channelDescriptor = deviceIP & ":" & devicePort.ToString
        ' Each timer has AutoReset False and its handler calls Start when done, so the interval
        ' runs from the end of one run to the next start and no handler overlaps itself: about 100
        ' ms between queue polls, 10 s between keep-alive sends and 60 s between reviews.
        TransmitTimer = New System.Timers.Timer(100)
        AddHandler TransmitTimer.Elapsed, New ElapsedEventHandler(AddressOf SubQueueProcessor)
        TransmitTimer.AutoReset = False
        TransmitTimer.Enabled = True
        KeepAliveTransmitTimer = New System.Timers.Timer(10000)
        AddHandler KeepAliveTransmitTimer.Elapsed, New ElapsedEventHandler(AddressOf KeepAliveMessageTransmit)
        KeepAliveTransmitTimer.AutoReset = False
        KeepAliveTransmitTimer.Enabled = True
        KeepAliveReviewTimer = New System.Timers.Timer(60000)
        AddHandler KeepAliveReviewTimer.Elapsed, New ElapsedEventHandler(AddressOf KeepAliveMessageReview)
        KeepAliveReviewTimer.AutoReset = False
        KeepAliveReviewTimer.Enabled = True
        GC.KeepAlive(TransmitTimer)
        GC.KeepAlive(KeepAliveTransmitTimer)
        GC.KeepAlive(KeepAliveReviewTimer)
    End Sub
    '==============================================================
    Private Sub SubQueueProcessor(ByVal source As Object, ByVal e As ElapsedEventArgs)
        ' Transmit tick. It runs at most one command per tick, and only takes from the low queue
        ' when the high queue is empty. Example: with two high and three low items queued, the
        ' first low item runs on the third tick. Afterwards it checks the unlock schedule, or
        ' tears down if OKToTerminate is set.
        Dim localAccess As New DataAccess
        Try
            If SubQueueHigh(ConnectionNumber).Count > 0 Then
                Dim HardwareCommand As String() = SubQueueHigh(ConnectionNumber).Dequeue
                ProcessHardwareCommand(HardwareCommand)
            Else
                If SubQueueLow(ConnectionNumber).Count > 0 Then
                    Dim HardwareCommand As String() = SubQueueLow(ConnectionNumber).Dequeue

                    ProcessHardwareCommand(HardwareCommand)
                End If
            End If
            ' The normal path restarts the timer; the else branch and the exception handler are
            ' the only places that let the tick loop end.
            If OKToTerminate = False Then
                ' Throttle: the schedule lookup below needs several database calls, so it runs
                ' only when more than a second has passed since the last check.
                If DateTime.Now > lastScheduleCheck.AddSeconds(1) Then
                    ' Door index 0 of this device, the same door whose ID the card checks use.
                    Dim doorID As String = localAccess.RetrieveDoorID(deviceID, 0)
                    Dim unlockInterval As Boolean = UnlockSchedulePeriodOccurring(doorID)
                    ' Starts the scheduled unlock once per period and only while no mode holds it
                    ' back. When FirstPersonIn is set, the first granted card in ReceiveCallback
                    ' starts it instead.
                    If unlockInterval = True And UnlockScheduleActive = False And LockDown = False And PassageMode = False And FirstPersonIn = False Then
                        UnlockScheduleActive = True
                        Send("F13" & ChrW(3) & "X")
                        localAccess.Log("Door unlocked by schedule.", "SUCCESS", 440, "", "", "", "", "", "", "", localAccess.LookupDoorNameByDoorID(doorID), "", localAccess.LookupDoorNameByDoorID(doorID).Trim, "", "", "")
                    End If
                    If unlockInterval = False And UnlockScheduleActive = True And LockDown = False And PassageMode = True Then
                        UnlockScheduleActive = False
                        Send("F11" & ChrW(3) & "X")
                        localAccess.Log("Door returned to normal operation by schedule.", "SUCCESS", 441, "", "", "", "", "", "", "", localAccess.LookupDoorNameByDoorID(doorID), "", localAccess.LookupDoorNameByDoorID(doorID), "", "", "")
                    End If
                    ' A door set to normal or lockdown during the period has nothing to undo, but its
                    ' schedule ends all the same.
                    If unlockInterval = False And UnlockScheduleActive = True Then UnlockScheduleActive = False
                    lastScheduleCheck = DateTime.Now
                End If
                ' Restarted only after the tick's work, so a slow command or a blocking Connect
                ' delays the next poll instead of running alongside it.
                TransmitTimer.Start()
                Exit Sub
            Else
                ' Teardown. The termination entry is logged only if the connection had been
                ' reported established.
                If ConnectionEstablished = True Then
                    localAccess.Log("Connection process terminated.", "FAIL", 998, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
                End If
                ' Marking the slot "NULL", recording "NA" as the return time and emptying both
                ' queues means commands still queued for this connection are discarded rather than
                ' run later.
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                localAccess.SetDeviceReturnTime(deviceID, "NA")
                SubQueueHigh(ConnectionNumber).Clear()
                SubQueueLow(ConnectionNumber).Clear()
                KeepAliveTransmitTimer.Dispose()
                KeepAliveReviewTimer.Dispose()
                ' Dispose closes the socket and disposes all three timers, including the two just
                ' disposed; disposing a System.Timers.Timer again has no further effect.
                ' TransmitTimer is not restarted, so the tick loop ends here.
                Dispose(True)
            End If
        Catch ex As Exception
            ' Any exception in a tick ends the connection the same way as OKToTerminate and
            ' additionally sets ConnectionState false. Such exceptions include a bad IP in
            ' Connect, an item shorter than nine slots, or a database error in the schedule check.
            OKToTerminate = True
            If ConnectionEstablished = True Then
                localAccess.Log("Connection process terminated.", "FAIL", 998, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
            End If
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            localAccess.SetDeviceReturnTime(deviceID, "NA")
            SubQueueHigh(ConnectionNumber).Clear()
            SubQueueLow(ConnectionNumber).Clear()
            KeepAliveTransmitTimer.Dispose()
            KeepAliveReviewTimer.Dispose()
            Dispose(True)
        End Try
    End Sub
    '==============================================================
    Private Sub KeepAliveMessageTransmit(ByVal source As Object, ByVal e As ElapsedEventArgs)
        ' Sends F20 every 10 s whether or not the socket is connected; SendData silently skips an
        ' unconnected socket. Errors are swallowed and Finally restarts the timer, so sending
        ' continues until teardown disposes it.
        Try
            Send("F20")
        Catch
        Finally
            KeepAliveTransmitTimer.Start()
        End Try
    End Sub
    '==============================================================
    Private Sub KeepAliveMessageReview(ByVal source As Object, ByVal e As ElapsedEventArgs)
        ' Every 60 s, a KeepAlive flag set by at least one LOOPBACK tag since the last review is
        ' consumed. Otherwise the failure is logged and the socket closed. With sends every 10 s,
        ' one reply among roughly six sends in the window is enough.
        Dim Access As New DataAccess
        Try
            If KeepAlive = True Then
                KeepAlive = False
            Else
                Access.Log("Keep alive failed to return.", "FAIL", 659, "", "", "", "", "", "", "", deviceIP, "", deviceIP, "", "", "")
                ' Closing the socket ends the receive chain, and OKToTerminate makes the next
                ' transmit tick clear the queues and dispose the instance.
                OKToTerminate = True
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                ConnectionState(ConnectionNumber) = False
                Access.SetDeviceReturnTime(deviceID, "NA")
                client.Close()
            End If
        Catch
        Finally
            ' Restarted even after a failure; only teardown stops it by disposing the timer.
            KeepAliveReviewTimer.Start()
        End Try
    End Sub
    '==============================================================
    Private Sub ProcessHardwareCommand(ByVal SubQueueItem As String())
        ' Runs one queued item, a string array. Slot 5 selects the action, slot 2 is the raw text
        ' for "201", and slots 3, 7 and 8 give the status, label and location of a "207" log
        ' entry. All five slots are read before the Select, so an item with fewer than nine
        ' elements throws into SubQueueProcessor's handler.
        Dim Access As New DataAccess
        Dim startTime As DateTime = DateTime.Now
        Dim friendlyLabel As String = SubQueueItem(7)
        Dim HardwareCommand As String = SubQueueItem(5)
        Dim successMessage As String = SubQueueItem(3)
        Dim ipOverride As String = SubQueueItem(8)
        Dim messageString As String = SubQueueItem(2)
        ' These locals shadow the fields and are re-read from the database for each command. Val
        ' turns a malformed port into a number instead of throwing, e.g. "80x" gives 80 and "abc"
        ' gives 0.
        Dim deviceIP As String = Access.LookupIPByDeviceID(ConnectionThreadTable(ConnectionNumber))
        Dim devicePortString As String = Access.LookupPortByDeviceID(ConnectionThreadTable(ConnectionNumber)).ToString.Trim
        Dim devicePort As Integer = CInt(Val(devicePortString))
        ' A Nothing command becomes empty and matches no Case; the item then only records its
        ' return time. The same holds for any unknown command.
        If HardwareCommand Is Nothing Then HardwareCommand = ""
        Select Case HardwareCommand
            Case "W"
                OKToTerminate = False
            ' "Z" closes the socket without disposing the instance; the next tick, seeing
            ' OKToTerminate, completes the teardown.
            Case "Z"
                OKToTerminate = True
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                ConnectionState(ConnectionNumber) = False
                Access.SetDeviceReturnTime(deviceID, "NA")
                If Not client Is Nothing Then client.Close()
            ' Connect blocks this tick until ConnectCallback signals. Because the transmit timer
            ' restarts only after the tick, no other queued command runs meanwhile.
            Case "Y"
                OKToTerminate = False
                Connect(deviceIP, devicePort)
            Case "207"
                ' An empty location falls back to the device IP looked up above.
                If String.IsNullOrEmpty(ipOverride) Then
                    ipOverride = deviceIP
                End If
                Access.Log(friendlyLabel, successMessage, 0, "", "", "", "", "", "", "", "", "", ipOverride, "", "", "")
            ' Starts another receive on the current socket, in addition to any receive already
            ' pending.
            Case "224"
                Receive(client)
            Case "201"
                Send(messageString)
            Case "225"
                FirstPersonIn = True
                Dim doorID As String = Access.RetrieveDoorID(deviceID, 0)
                Access.Log("First person in feature enabled.", "SUCCESS", 0, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(doorID), "", Access.LookupDoorNameByDoorID(doorID), "", "", "")
            Case "226"
                FirstPersonIn = False
                Dim doorID As String = Access.RetrieveDoorID(deviceID, 0)
                Access.Log("First person in feature disabled.", "SUCCESS", 0, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(doorID), "", Access.LookupDoorNameByDoorID(doorID), "", "", "")
        End Select
        Try
            ' Stores the command's run time rounded to whole milliseconds, e.g. 12.4 ms is stored
            ' as "12 ms.". A failure here is swallowed so it cannot end the connection.
            Access.SetDeviceReturnTime(deviceID, CInt(DateTime.Now.Subtract(startTime).TotalMilliseconds).ToString & " ms.")
        Catch
        End Try
    End Sub
    '==============================================================
    Private Sub Connect(ByVal ip As String, ByVal port As Integer)
        ' Opens a new IPv4 TCP socket and waits synchronously for the asynchronous connect, then
        ' starts receiving. Only ObjectDisposedException is caught here; a string that
        ' IPAddress.Parse rejects throws out to SubQueueProcessor's handler, which ends the
        ' connection.
        Dim Access As New DataAccess
        Try
            ' Reset before BeginConnect, so WaitOne waits for this attempt's callback rather than
            ' returning on a signal left by an earlier connect.
            connectDone.Reset()
            Dim ipa As IPAddress = IPAddress.Parse(ip)
            remoteEP = New IPEndPoint(ipa, port)
            client = New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            client.LingerState.Enabled = False
            ' These timeouts govern synchronous socket calls; the connect, send and receive calls
            ' in this class are all asynchronous Begin/End pairs.
            client.ReceiveTimeout = 10000
            client.SendTimeout = 10000
            client.BeginConnect(remoteEP, New AsyncCallback(AddressOf ConnectCallback), client)
            ' Waits with no timeout. ConnectCallback sets the event in Finally, so this returns
            ' after success and after failure.
            connectDone.WaitOne()
            ' Called even when the connect failed: Receive then finds the socket unconnected and
            ' sets OKToTerminate, and the next tick ends the connection.
            Receive(client)
        Catch ex As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
        End Try

    End Sub
    '==============================================================
    Private Sub ConnectCallback(ByVal ar As IAsyncResult)
        ' Completes the connect on a pool thread. An EndConnect failure is swallowed and leaves
        ' the socket unconnected for Receive to detect; it is logged only if this instance had
        ' already logged an established connection.
        Dim LocalAccess As New DataAccess
        ' Retrieve the socket from the state object.  
        Dim Sock As Socket = CType(ar.AsyncState, Socket)
        ' Complete the connection.  
        Try
            Sock.EndConnect(ar)
        Catch
            Dim deviceIP As String = LocalAccess.LookupIPByDeviceID(ConnectionThreadTable(ConnectionNumber))
            If ConnectionEstablished = True Then
                LocalAccess.Log("Unable to connect to end point.", "FAIL", 663, "", "", "", "", "", "", "", channelDescriptor, "", "", "", "", "")
            End If
        Finally
            ' Set in Finally so Connect's WaitOne returns on every outcome.
            connectDone.Set()
        End Try
    End Sub
    '==============================================================
    Private Sub SendData(ByVal client As Socket, ByVal data As String)
        ' ASCII-encodes the text, so characters outside ASCII become '?', and starts an
        ' asynchronous send. Nothing is sent and nothing is reported when the socket is Nothing or
        ' not connected.
        Dim Access As New DataAccess
        Try
            Dim byteData As Byte() = Encoding.ASCII.GetBytes(data)
            If Not client Is Nothing Then
                If client.Connected Then
                    ' Completion and its errors are handled in SendCallback, not here.
                    client.BeginSend(byteData, 0, byteData.Length, 0, New AsyncCallback(AddressOf SendCallback), client)
                End If
            End If
        Catch ex As ObjectDisposedException
            ' Only a disposed socket is handled here; it marks the connection for teardown like
            ' the other socket failure paths.
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
            Exit Sub
        End Try
    End Sub
    '==============================================================
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        ' Retrieve the socket from the state object.  
        Dim Access As New DataAccess
        ' Finishes the send. A disposed socket or a socket error marks the connection for
        ' teardown; other exception types are not caught here.
        Dim Sock As Socket = CType(ar.AsyncState, Socket)

        ' Complete sending the data to the remote device.
        Try
            Sock.EndSend(ar)
        Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is SocketException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
            Exit Sub
        End Try

    End Sub
    '==============================================================
    Private Sub Send(ByVal data As String)
        ' Every outgoing message gets a carriage return (character 13) appended, so "F20" goes out
        ' as F, 2, 0 and byte 13.
        data = data & System.Convert.ToChar(13)
        SendData(client, data)
    End Sub
    '==============================================================
    Private Sub Receive(ByVal client As Socket)
        ' Starts the receive chain with a new state object; ReceiveCallback keeps re-arming with
        ' that same state. ConnectionState becomes true only when the socket is connected at this
        ' point.
        Dim Access As New DataAccess
        Try
            ' Create the state object.  
            Dim state As New StateObject()
            state.workSocket = client
            If client.Connected Then
                ' Each read asks for BufferSize (256) bytes. The array declared as
                ' buffer(BufferSize) has 257 elements, since VB takes the upper bound, so the
                ' count fits.
                client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
                ConnectionState(ConnectionNumber) = True
            Else
                ' An unconnected socket, for example after a failed connect, ends the connection
                ' on the next transmit tick.
                OKToTerminate = True
            End If
        Catch ex As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
        End Try
    End Sub
    '==============================================================
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        ' Retrieve the state object and the handler socket  
        ' from the asynchronous state object.
        Dim Access As New DataAccess
        ' Handles one received chunk. The chunk is appended to PreviousPackets, every complete
        ' CR-terminated packet is cut off and dispatched, and the receive is re-armed. Packets
        ' with an ETX tag update status, keep-alive or operator-unlock logs; SOH packets set door
        ' modes; STX packets log exit requests; anything else is treated as a card ID and granted
        ' or denied through LookupCode.
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim Sock As Socket = state.workSocket
        Dim Read As Integer = 0
        Dim returnString As String = ""
        ' Looked up once per chunk; it serves the status updates and card checks for every packet
        ' in the chunk.
        Dim doorID As String = Access.RetrieveDoorID(ConnectionThreadTable(ConnectionNumber), 0).Trim
        Try
            ' Read data from the client socket.   
            Read = Sock.EndReceive(ar)
            ' There might be more data, so store the data received so far.  
            returnString = Encoding.ASCII.GetString(state.buffer, 0, Read)
            ' Example: PreviousPackets empty and a chunk "A<CR>B". Pass one only appends, giving
            ' "A<CR>B". Pass two cuts "A" and leaves "B", which has no CR, so the loop stops and
            ' "B" waits for the next chunk.
            Do
                ' When the buffer held no CR, the chunk is only appended on this pass. Loop While
                ' then sees any CR the chunk brought and runs again; Reprocess has cleared
                ' returnString, so that pass appends nothing before cutting.
                If PreviousPackets.IndexOf(System.Convert.ToChar(13)) = -1 Then
                    PreviousPackets = PreviousPackets & returnString
                Else
                    PreviousPackets = PreviousPackets & returnString

                    ' The packet is the text before the first CR; everything after it stays
                    ' buffered.
                    Dim PacketToProcess As String = PreviousPackets.Substring(0, PreviousPackets.IndexOf(System.Convert.ToChar(13)))
                    PreviousPackets = PreviousPackets.Substring(PreviousPackets.IndexOf(System.Convert.ToChar(13)) + 1)
                    ' A remainder that is exactly one CR is dropped. Otherwise it would come back
                    ' as an empty packet that reaches the card branch.
                    If PreviousPackets = System.Convert.ToChar(13) Then PreviousPackets = ""
                    ' Packets containing ETX (character 3) carry a tag after it. Those without one
                    ' get String.Empty back and go to the SOH, STX and card handling below.
                    If ReturnTransactionTag(PacketToProcess) IsNot String.Empty Then
                        Select Case ReturnTransactionTag(PacketToProcess).Trim
                            ' A LOOPBACK tag only sets KeepAlive for the next keep-alive review
                            ' and skips the operator-unlock check.
                            Case "LOOPBACK"
                                KeepAlive = True
                                GoTo Reprocess
                            ' Two-digit status tags: the first digit goes to UpdateDPSStatus and
                            ' the second to UpdateDoorStatus, e.g. S10 stores "1" and "0". A
                            ' non-numeric door ID makes Convert.ToInt32 throw into the catch-all
                            ' below.
                            Case "S00"
                                Access.UpdateDPSStatus(Convert.ToInt32(doorID), "0")
                                Access.UpdateDoorStatus(Convert.ToInt32(doorID), "0")
                            Case "S01"
                                Access.UpdateDPSStatus(Convert.ToInt32(doorID), "0")
                                Access.UpdateDoorStatus(Convert.ToInt32(doorID), "1")
                            Case "S10"
                                Access.UpdateDPSStatus(Convert.ToInt32(doorID), "1")
                                Access.UpdateDoorStatus(Convert.ToInt32(doorID), "0")
                            Case "S11"
                                Access.UpdateDPSStatus(Convert.ToInt32(doorID), "1")
                                Access.UpdateDoorStatus(Convert.ToInt32(doorID), "1")
                        End Select
                        ' The 15 characters of UNLOCKEDBYADMIN are followed by the operator's
                        ' credential ID, e.g. the tag UNLOCKEDBYADMIN42 gives "42", which supplies
                        ' the operator's name for the log.
                        If ReturnTransactionTag(PacketToProcess).StartsWith("UNLOCKEDBYADMIN") Then
                            Dim adminCredentialID As String = ReturnTransactionTag(PacketToProcess).Substring(15)
                            Dim adminLName As String = Access.LookupAdminLastName(adminCredentialID).Trim
                            Dim adminFName As String = Access.LookupAdminFirstName(adminCredentialID).Trim
                            Dim unlockSoftwareDoorName As String = Access.LookupDoorNameByDoorID(Access.RetrieveDoorID(deviceID, 0).Trim)
                            Access.Log("Access granted by operator: " & adminLName & ", " & adminFName, "SUCCESS", 450, "", "", "", "", "", "", "", unlockSoftwareDoorName, adminLName & ", " & adminFName, deviceIP, "", "", adminCredentialID)
                        End If
                    Else
                        ' SOH (character 1) marks mode replies. Once it is removed, OK is ignored,
                        ' PASSAGE, LOCKDOWN and NORMAL set the two mode flags and log, and any
                        ' other text is logged as a POST entry.
                        If PacketToProcess.IndexOf(System.Convert.ToChar(1)) <> -1 Then
                            PacketToProcess = PacketToProcess.Replace(System.Convert.ToChar(1), "").Trim
                            ' Despite its name this holds a door ID: the mode logs turn it into a
                            ' door name, and the POST entry passes it as is.
                            Dim unlockRelayDoorName As String = Access.RetrieveDoorID(deviceID, 0)
                            Select Case PacketToProcess
                                Case "OK"
                                    GoTo Reprocess
                                Case "PASSAGE"
                                    Access.Log("Door set to passage mode.", "SUCCESS", 451, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(unlockRelayDoorName), "", deviceIP, "", "", "")
                                    PassageMode = True
                                    LockDown = False
                                    GoTo Reprocess
                                Case "LOCKDOWN"
                                    Access.Log("Door set to lockdown mode.", "SUCCESS", 452, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(unlockRelayDoorName), "", deviceIP, "", "", "")
                                    PassageMode = False
                                    LockDown = True
                                    GoTo Reprocess
                                Case "NORMAL"
                                    Access.Log("Door set to normal operation.", "SUCCESS", 453, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(unlockRelayDoorName), "", deviceIP, "", "", "")
                                    PassageMode = False
                                    LockDown = False
                                    GoTo Reprocess
                                Case Else
                                    Access.Log(PacketToProcess.Trim.Replace(System.Convert.ToChar(1), ""), "POST", 0, "", "", "", "", "", "", "", deviceIP & ":" & devicePort.ToString, "", deviceIP, "", unlockRelayDoorName, "")
                            End Select
                        ElseIf PacketToProcess.IndexOf(System.Convert.ToChar(2)) <> -1 Then
                            Dim PushButtonDoorName As String = Access.RetrieveDoorName(deviceID, 0)
                            ' STX (character 2) marks input events. Only REQUEST_TO_EXIT is
                            ' logged; other STX packets have no Case and are dropped.
                            PacketToProcess = PacketToProcess.Trim.Replace(System.Convert.ToChar(2), "")
                            Select Case PacketToProcess
                                Case "REQUEST_TO_EXIT"
                                    Access.Log("Request to exit.", "MESSAGE", 459, "", "", "", "", "", "", "", PushButtonDoorName.Trim, "", "", "", Access.RetrieveDoorID(deviceID, 0).Trim, "")
                                    GoTo Reprocess
                            End Select
                        ElseIf PacketToProcess = System.Convert.ToChar(13) Then
                            GoTo Reprocess
                        Else
                            ' Every remaining packet is treated as a card ID read at this door.
                            Dim delay As String = Access.LookupUnlockDelayForDoor(doorID).Trim
                            Dim ControlRelayDoorName As String = Access.LookupDoorNameByDoorID(doorID).Trim
                            Dim CardholderID As String = Access.LookupCardholderIDByCardID(PacketToProcess.Trim)
                            Dim CardholderName As String = Access.LookupCardholderName(CardholderID)
                            ' LookupCode returns "1" or "0" in slot 0 and a reason in slot 1.
                            Dim UnlockCode() As String = LookupCode(PacketToProcess.Trim, doorID)
                            Dim authorized As String = UnlockCode(0)
                            Dim CodeNotFoundMessage As String = UnlockCode(1)
                            If authorized = "1" Then
                                ' A valid card during lockdown, passage mode or an active unlock
                                ' schedule is logged with its own action (420, 421, 422) and no
                                ' F01 is sent. GoTo Reprocess also skips the e-mail alerts below.
                                If LockDown = True Then
                                    Access.Log(DateTime.Now, "Cannot grant access to valid card, door is in lock-down mode, Card ID: " & PacketToProcess.Trim, "Success", 420, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    GoTo Reprocess
                                ElseIf PassageMode = True Then
                                    Access.Log(DateTime.Now, "Cannot grant access to valid card, door is in passage mode, Card ID: " & PacketToProcess.Trim, "Success", 421, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    GoTo Reprocess
                                ElseIf UnlockScheduleActive = True Then
                                    Access.Log(DateTime.Now, "Access granted during unlock schedule, card ID: " & PacketToProcess.Trim, "Success", 422, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    GoTo Reprocess
                                Else
                                    Access.Log(DateTime.Now, "Access granted, card ID: " & PacketToProcess.Trim, "Success", 400, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    ' The door's unlock delay is padded to two digits, e.g. "5"
                                    ' sends F0105; a longer delay is sent unchanged, since PadLeft
                                    ' never truncates.
                                    Send("F01" & delay.PadLeft(2, "0"))
                                    ' First person in: a granted card during an unlock period
                                    ' starts the scheduled unlock, which the one-second check in
                                    ' SubQueueProcessor holds back while FirstPersonIn is set.
                                    If FirstPersonIn = True Then
                                        If LockDown = False And PassageMode = False Then
                                            If UnlockSchedulePeriodOccurring(doorID) = True Then
                                                If UnlockScheduleActive = False Then
                                                    UnlockScheduleActive = True
                                                    Send("F13" & ChrW(3) & "X")
                                                    Access.Log("Door unlocked by schedule.", "SUCCESS", 440, "", "", "", "", "", "", "", Access.LookupDoorNameByDoorID(doorID), "", Access.LookupDoorNameByDoorID(doorID).Trim, "", "", "")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else

                                ' The reasons come from LookupCode. "CODE NOT FOUND" (no
                                ' access-level row) and an empty reason (unknown card, or no
                                ' schedule interval covering now) fall to Case Else and are logged
                                ' as invalid ID, action 401.
                                Select Case CodeNotFoundMessage
                                    Case "CARD NOT ACTIVE"
                                        Access.Log(DateTime.Now, "Access denied, card status not active, ID: " & PacketToProcess.Trim, "Fail", 403, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    Case "CARD EXPIRED"
                                        Access.Log(DateTime.Now, "Access denied, card expired, ID: " & PacketToProcess.Trim, "Fail", 404, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    Case "INVALID SCHEDULE"
                                        Access.Log(DateTime.Now, "Access denied, access denied by schedule, ID: " & PacketToProcess.Trim, "Fail", 402, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    Case "CARD NOT FOUND"
                                        Access.Log(DateTime.Now, "Access denied, invalid ID: " & PacketToProcess.Trim, "Fail", 401, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    Case "RESWIPE INTERVAL ENFORCED"
                                        Access.Log(DateTime.Now, "Access denied, interval suppression enforced on ID: " & PacketToProcess.Trim, "FAIL", 405, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                    Case Else
                                        Access.Log(DateTime.Now, "Access denied, invalid ID: " & PacketToProcess.Trim, "Fail", 401, deviceIP, devicePort.ToString, "", "", "0", PacketToProcess.Trim, CardholderName, ControlRelayDoorName, "", "", CardholderID, doorID, "")
                                End Select
                            End If
                            ' Alerts run after plain grants (400) and after every denial: once for
                            ' alerts keyed by card ID and once for alerts keyed by the cardholder.
                            EmailAlertCheckByCardID(PacketToProcess.Trim, Access.RetrieveDoorName(deviceID, 0))
                            EmailAlertCheckByCardholderID(CardholderID, PacketToProcess.Trim, Access.RetrieveDoorName(deviceID, 0))
                        End If
                    End If
                End If
' Clearing returnString stops the next pass from appending the same chunk a second time.
Reprocess:
                returnString = ""
            Loop While PreviousPackets.IndexOf(System.Convert.ToChar(13)) <> -1
            ' Leaving the Try by GoTo still runs Finally first, which re-arms the receive.
            GoTo EndOfReceiveFunction
        Catch socketError As SocketException
            ' Socket, disposed-socket and I/O failures all mark the connection for teardown and
            ' close the socket. With the socket closed, Finally does not re-arm.
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
            Sock.Close()
            GoTo EndOfReceiveFunction
        Catch objectDisposed As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
            Sock.Close()
            GoTo EndOfReceiveFunction
        Catch IOerror As IO.IOException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            Access.SetDeviceReturnTime(deviceID, "NA")
            Sock.Close()
            GoTo EndOfReceiveFunction
        Catch er As ArgumentOutOfRangeException
            GoTo EndOfReceiveFunction
        Catch
            ' Other errors, such as a failed lookup or conversion while handling a packet, abandon
            ' the rest of this chunk's loop. Complete packets still in PreviousPackets wait for
            ' the next chunk, and Finally re-arms the receive because Read is non-zero.
            GoTo EndOfReceiveFunction
        Finally
            ' Read stays 0 when EndReceive threw or returned 0 because the peer closed. The chain
            ' then stops, and in the close case nothing here ends the connection; the keep-alive
            ' review closes it within one or two review periods.
            If Not Read = 0 Then
                If Not Sock Is Nothing Then
                    If Sock.Connected Then
                        Sock.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
                    End If
                End If
            End If
        End Try
EndOfReceiveFunction:
        ' Reached after every callback, including the error paths, so the first callback to finish
        ' logs "Connection established." once for this instance.
        If ConnectionEstablished = False Then
            Access.Log("Connection established.", "SUCCESS", 999, "", "", "", "", "", "", "", channelDescriptor, "", channelDescriptor, "", "", "")
            ConnectionEstablished = True
        End If
    End Sub
    '==============================================================
    Private Function ReturnTransactionTag(ByVal response As String) As String
        ' Returns the text after the first ETX with every CR removed, e.g. "12" & ETX & "S01"
        ' gives "S01". Text without an ETX gives String.Empty.
        If response.IndexOf(System.Convert.ToChar(3)) <> -1 Then
            Dim tagStartByteIndex As Integer = response.IndexOf(System.Convert.ToChar(3))
            ReturnTransactionTag = response.Substring(tagStartByteIndex + 1).Replace(System.Convert.ToChar(13), "")
        Else
            ReturnTransactionTag = String.Empty
        End If
    End Function
    '==============================================================
    Private Function LookupCode(ByVal CardID As String, ByVal doorID As String) As String() ' 1) boolean 2) badge unauthorized or ok
        ' Decides a card read at a door and returns {"1" or "0", reason, ""}. The checks run in
        ' order: card row exists, Status is Active, ExpirationDate not passed when CardExpires is
        ' set, reswipe interval, access-level row for this door, then that row's schedule. An
        ' unknown card returns "0" with an empty reason.
        Dim Access As New DataAccess
        Dim ReturnResult As Boolean = False
        Dim CodeNotFoundMessage As String = String.Empty
        ' Single quotes in values are doubled before being placed in SQL literals, here and in
        ' each query below.
        Dim myDS As DataSet = Access.RetrieveCustomDataset("SELECT CardID,AccessLevel,Status,CardExpires,ExpirationDate" & " FROM Cards WHERE CardID = '" & Replace(CardID.Trim, "'", "''") & "';", "Cards")
        If Not myDS.Tables("Cards").Rows.Count = 0 Then
            If Not myDS.Tables("Cards").Rows(0)("Status").ToString.Trim = "Active" Then
                ReturnResult = False
                CodeNotFoundMessage = "CARD NOT ACTIVE"
            Else
                ' Expiry is checked only when CardExpires converts to True; a card without expiry
                ' skips straight to the reswipe check.
                If Convert.ToBoolean(myDS.Tables("Cards").Rows(0)("CardExpires")) Then
                    If CDate(myDS.Tables("Cards").Rows(0)("ExpirationDate")) < DateTime.Now Then
                        ReturnResult = False
                        CodeNotFoundMessage = "CARD EXPIRED"
                        GoTo SkipReturnResult
                    End If
                End If
                Try 'verify reswipe interval
                    ' Property4 of the door holds the reswipe interval as "<quantity> <unit>",
                    ' e.g. "30 Second(s)" splits at the first space into 30 and Second(s), so
                    ' limitTime becomes 30 seconds ago. Any error in this block, such as a value
                    ' with no space, is swallowed and the reswipe check is skipped.
                    Dim reswipeString As String = Convert.ToString(Access.RetrieveCustomDataset("SELECT DoorID,Property4" & " FROM Doors WHERE DoorID = '" & Replace(doorID, "'", "''") & "';", "Doors").Tables(0).Rows(0)("Property4")).Trim
                    If Not String.IsNullOrEmpty(reswipeString) Then
                        Dim space As Integer = reswipeString.IndexOf(" ")
                        Dim intervalQuantityString As String = reswipeString.Substring(0, space)
                        Dim intervalTypeString As String = reswipeString.Substring(space + 1)
                        Dim limitTime As DateTime = Nothing
                        ' An unrecognised unit leaves limitTime at DateTime's default value, so
                        ' the cutoff reaches back to the earliest date.
                        Select Case intervalTypeString
                            Case "Second(s)"
                                ' Negating the string converts it to a number, e.g. "30" gives
                                ' -30. AddMonths and AddYears need whole numbers, so those two
                                ' convert explicitly.
                                limitTime = DateTime.Now.AddSeconds(-(intervalQuantityString))
                            Case "Minute(s)"
                                limitTime = DateTime.Now.AddMinutes(-(intervalQuantityString))
                            Case "Hour(s)"
                                limitTime = DateTime.Now.AddHours(-(intervalQuantityString))
                            Case "Day(s)"
                                limitTime = DateTime.Now.AddDays(-(intervalQuantityString))
                            Case "Month(s)"
                                limitTime = DateTime.Now.AddMonths(-(Convert.ToInt32(intervalQuantityString)))
                            Case "Year(s)"
                                limitTime = DateTime.Now.AddYears(-(Convert.ToInt32(intervalQuantityString)))
                        End Select
                        ' Only history entries with action 400, the plain grant that
                        ' ReceiveCallback logs, count as earlier uses; grants during an unlock
                        ' schedule (422) do not. The cutoff is written using the current culture's
                        ' short date and long time formats.
                        Dim recentActivityDS As DataSet = Access.RetrieveCustomDataset("SELECT HardwareTimestamp,DoorID,CardID,ActionID" & " FROM History WHERE ActionID='400' AND CardID = '" & Replace(CardID, "'", "''") & "' AND HardwareTimestamp >= '" & limitTime.ToShortDateString & " " & limitTime.ToLongTimeString & "';", "History")
                        If recentActivityDS.Tables(0).Rows.Count > 0 Then
                            ' History rows at doors with no reswipe interval of their own are
                            ' marked deleted; the second pass skips rows in the Deleted state.
                            For row As Integer = 0 To (recentActivityDS.Tables(0).Rows.Count - 1)
                                Dim historyDoorID = Convert.ToString(recentActivityDS.Tables(0).Rows(row)("DoorID")).Trim
                                If String.IsNullOrEmpty(Access.GetDoorReswipeInterval(historyDoorID).Trim) Then
                                    recentActivityDS.Tables(0).Rows(row).Delete()
                                End If
                            Next
                        End If
                        If recentActivityDS.Tables(0).Rows.Count > 0 Then
                            For row As Integer = 0 To (recentActivityDS.Tables(0).Rows.Count - 1)
                                If recentActivityDS.Tables(0).Rows(row).RowState = DataRowState.Deleted Then Continue For
                                Dim historyDoorID = Convert.ToString(recentActivityDS.Tables(0).Rows(row)("DoorID")).Trim
                                If Not String.IsNullOrEmpty(Access.GetDoorReswipeInterval(doorID)) Then
                                    ReturnResult = False
                                    CodeNotFoundMessage = "RESWIPE INTERVAL ENFORCED"
                                    GoTo SkipReturnResult
                                End If
                            Next
                        End If
                    End If
                Catch
                End Try 'end re-swipe interval verification
                ' The card's access level must have a row in AccessLevelMatrix for this door, or
                ' the read is denied with "CODE NOT FOUND".
                Dim AccessLevel As String = myDS.Tables("Cards").Rows(0)("AccessLevel").ToString.Trim
                Dim pCom As String = "SELECT * FROM AccessLevelMatrix WHERE AccessLevelID ='" & Replace(AccessLevel, "'", "''") & "' AND DoorID ='" & Replace(doorID, "'", "''") & "';"
                Dim ds As DataSet = Access.RetrieveCustomDataset(pCom, "AccessLevelMatrix")
                ds.Locale = System.Globalization.CultureInfo.InvariantCulture
                If ds.Tables("AccessLevelMatrix").Rows.Count > 0 Then
                    Dim ScheduleID As String = ds.Tables("AccessLevelMatrix").Rows(0)("ScheduleID").ToString.Trim
                    ' "Always" and "Never" are fixed ScheduleID values; anything else names a row
                    ' in Schedules, evaluated below.
                    If ScheduleID = "Always" Then
                        ReturnResult = True
                    Else
                        If ScheduleID = "Never" Then
                            ReturnResult = False
                            CodeNotFoundMessage = "INVALID SCHEDULE"
                        Else
                            'Whole Code To Verify Based on Schedule
                            Dim ScheduleData As DataSet = Access.RetrieveCustomDataset("SELECT * FROM Schedules WHERE ScheduleID = '" & Replace(ScheduleID, "'", "''") & "';", "Schedules")
                            ' A named schedule grants when any of its eight intervals covers the
                            ' current time. On a recurring or event holiday, the intervals flagged
                            ' Hol apply; in every case where no holiday interval granted, the
                            ' intervals flagged for today's weekday are tried. Without a match the
                            ' result is "0" with an empty reason.
                            ScheduleData.Locale = System.Globalization.CultureInfo.InvariantCulture
                            Dim startTimeString As String
                            Dim endTimeString As String
                            Dim RecurringHolidaysData As DataSet = Access.RetrieveCustomDataset("SELECT StartMonth,StartDate,StartTime,EndMonth,EndDate,EndTime FROM RecurringHolidays;", "RecurringHolidays")
                            RecurringHolidaysData.Locale = System.Globalization.CultureInfo.InvariantCulture
                            Dim RecurringHolidayMatchFound As Boolean = False
                            If RecurringHolidaysData.Tables("RecurringHolidays").Rows.Count > 0 Then
                                Dim todayMonth As Integer = DateTime.Now.Month
                                Dim todaysDate As Integer = DateTime.Now.Day
                                Dim holidayStartMonth As Integer
                                Dim holidayStartDate As Integer
                                Dim holidayStartTime As Integer
                                Dim holidayEndMonth As Integer
                                Dim holidayEndDate As Integer
                                Dim holidayEndTime As Integer
                                Dim row As Integer = 0
                                ' A recurring holiday row matches when today is on or after its
                                ' StartMonth, StartDate and StartTime and on or before its
                                ' EndMonth, EndDate and EndTime. Example: start 12/24 at 0, end
                                ' 12/26 at 2359; on December 25 at 10:00, 12 ≥ 12, 25 ≥ 24 and
                                ' 1000 ≥ 0, the end month equals 12 and 25 < 26, so it matches.
                                Do While row <= (RecurringHolidaysData.Tables("RecurringHolidays").Rows.Count - 1)
                                    holidayStartMonth = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("StartMonth"))
                                    If todayMonth >= holidayStartMonth Then
                                        holidayStartDate = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("StartDate"))
                                        If todaysDate >= holidayStartDate Or todayMonth > holidayStartMonth Then
                                            holidayStartTime = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("StartTime"))
                                            Dim timeResult As DateTime = DateTime.Now.ToLocalTime
                                            ' Times are compared as the hour followed by two-digit
                                            ' minutes, e.g. 9:05 becomes 905 and 14:30 becomes
                                            ' 1430. The stored start and end values are converted
                                            ' to integers and compared in the same form.
                                            Dim timeResultString As String = timeResult.Hour.ToString & timeResult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= holidayStartTime Or todayMonth > holidayStartMonth Or todaysDate > holidayStartDate Then
                                                holidayEndMonth = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("EndMonth"))
                                                If todayMonth < holidayEndMonth Then
                                                    RecurringHolidayMatchFound = True
                                                Else
                                                    If todayMonth <= holidayEndMonth Then
                                                        If todayMonth = holidayEndMonth Then
                                                            holidayEndDate = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("EndDate"))
                                                            If todaysDate <= holidayEndDate Then
                                                                If todaysDate < holidayEndDate Then
                                                                    RecurringHolidayMatchFound = True
                                                                Else
                                                                    If todaysDate = holidayEndDate Then
                                                                        holidayEndTime = Convert.ToInt32(RecurringHolidaysData.Tables("RecurringHolidays").Rows(row)("EndTime"))
                                                                        timeResult = DateTime.Now.ToLocalTime
                                                                        timeResultString = timeResult.Hour.ToString & timeResult.Minute.ToString.PadLeft(2, "0")
                                                                        If Convert.ToInt32(timeResultString) <= holidayEndTime Then
                                                                            RecurringHolidayMatchFound = True
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                If RecurringHolidayMatchFound = True Then
                                                    ' Hol1 to Hol8 mark which of the schedule's eight
                                                    ' intervals apply on holidays; a holiday with no
                                                    ' such interval covering now falls through to the
                                                    ' weekday check.
                                                    For bar As Integer = 1 To 8
                                                        startTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & bar.ToString & "Start").ToString.Trim
                                                        endTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & bar.ToString & "End").ToString.Trim
                                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Hol" & bar.ToString)) = True Then
                                                            timeResult = DateTime.Now.ToLocalTime
                                                            timeResultString = timeResult.Hour.ToString & timeResult.Minute.ToString.PadLeft(2, "0")
                                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                                ReturnResult = True
                                                                GoTo SkipReturnResult
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                    row = row + 1
                                Loop
                            End If
                            Dim EventHolidaysData As DataSet = Access.RetrieveCustomDataset("SELECT StartDate,EndDate FROM EventHolidays;", "EventHolidays")
                            EventHolidaysData.Locale = System.Globalization.CultureInfo.InvariantCulture
                            Dim EventHolidayMatchFound As Boolean = False
                            If EventHolidaysData.Tables("EventHolidays").Rows.Count > 0 Then
                                For row As Integer = 0 To (EventHolidaysData.Tables("EventHolidays").Rows.Count - 1)
                                    Dim holidayStartTime As Date = EventHolidaysData.Tables("EventHolidays").Rows(row)("StartDate")
                                    Dim holidayEndTime As Date = EventHolidaysData.Tables("EventHolidays").Rows(row)("EndDate")
                                    ' An event holiday matches when its StartDate is before now
                                    ' and its EndDate is now or later; the first matching row ends
                                    ' the search.
                                    If DateTime.Compare(holidayStartTime, DateTime.Now) < 0 And DateTime.Compare(holidayEndTime, DateTime.Now) >= 0 Then
                                        EventHolidayMatchFound = True
                                        Exit For
                                    End If
                                Next
                                If EventHolidayMatchFound = True Then
                                    For baz As Integer = 1 To 8
                                        startTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & baz.ToString & "Start").ToString.Trim
                                        endTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & baz.ToString & "End").ToString.Trim
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Hol" & baz.ToString)) = True Then
                                            Dim timeResult2 As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString2 As String = timeResult2.Hour.ToString & timeResult2.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString2) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString2) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                            ' DayOfWeek runs from 0 for Sunday to 6 for Saturday and selects the
                            ' Sun to Sat column prefix, joined with the interval number, e.g. Mon3
                            ' for interval 3 on a Monday.
                            Dim todaysWeekday As Integer = CType(DateTime.Now.DayOfWeek, Integer)
                            For x As Integer = 1 To 8
                                startTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & x.ToString & "Start").ToString.Trim
                                endTimeString = ScheduleData.Tables("Schedules").Rows(0)("Interval" & x.ToString & "End").ToString.Trim
                                Select Case todaysWeekday
                                    Case 0
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Sun" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            ' Bounds are inclusive: with 800 to 1700, both 8:00
                                            ' and 17:00 grant, while 17:01 (1701) does not.
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 1
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Mon" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 2
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Tue" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 3
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Wed" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 4
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Thu" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 5
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Fri" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                    Case 6
                                        If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Sat" & x.ToString)) = True Then
                                            Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                            Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTimeString) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTimeString) Then
                                                ReturnResult = True
                                                GoTo SkipReturnResult
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                    End If
                Else
                    ' The card's access level has no row for this door.
                    ReturnResult = False
                    CodeNotFoundMessage = "CODE NOT FOUND"
                End If
            End If
        End If

SkipReturnResult:
        ' Slot 2 stays empty; callers read only slots 0 and 1.
        Dim Returnstring() As String = {"", "", ""}
        Returnstring(1) = CodeNotFoundMessage
        If ReturnResult = True Then
            Returnstring(0) = "1"
            Return Returnstring
        Else
            Returnstring(0) = "0"
            Return Returnstring
        End If
    End Function
    '==============================================================
    Public Function UnlockSchedulePeriodOccurring(ByVal doorID As String) As Boolean
        ' True when the door's first UnlockSchedules row names a schedule with an interval that is
        ' flagged for today's weekday and covers the current time. It uses the same inclusive
        ' hour-minute comparison as LookupCode and ignores holidays. A missing unlock or schedule
        ' row gives False. SubQueueProcessor calls it once a second, and ReceiveCallback calls it
        ' on first-person-in grants.
        Dim Access As New DataAccess
        Dim ReturnResult As Boolean = False
        Dim UnlockSchedulesData As DataSet = Access.RetrieveCustomDataset("SELECT * FROM UnlockSchedules WHERE DoorID = '" & Replace(doorID, "'", "''") & "';", "UnlockSchedules")
        If UnlockSchedulesData.Tables("UnlockSchedules").Rows.Count > 0 Then
            ' Only the first UnlockSchedules row for the door is used; further rows for the same
            ' door are ignored.
            Dim ScheduleID As String = UnlockSchedulesData.Tables("UnlockSchedules").Rows(0)("ScheduleID").ToString.Trim
            Dim ScheduleData As DataSet = Access.RetrieveCustomDataset("SELECT * FROM Schedules WHERE ScheduleID = '" & Replace(ScheduleID, "'", "''") & "';", "Schedules")
            If ScheduleData.Tables("Schedules").Rows.Count > 0 Then
                Dim startTime As String
                Dim endTime As String
                Dim todaysWeekday As Integer = CType(DateTime.Now.DayOfWeek, Integer)
                For x As Integer = 1 To 8
                    startTime = ScheduleData.Tables("Schedules").Rows(0)("Interval" & x.ToString & "Start").ToString.Trim
                    endTime = ScheduleData.Tables("Schedules").Rows(0)("Interval" & x.ToString & "End").ToString.Trim
                    Select Case todaysWeekday
                        Case 0
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Sun" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 1
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Mon" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 2
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Tue" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 3
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Wed" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 4
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Thu" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 5
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Fri" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                        Case 6
                            If Convert.ToBoolean(ScheduleData.Tables("Schedules").Rows(0)("Sat" & x.ToString)) = True Then
                                Dim timeresult As DateTime = DateTime.Now.ToLocalTime
                                Dim timeResultString As String = timeresult.Hour.ToString & timeresult.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(timeResultString) >= Convert.ToInt32(startTime) And Convert.ToInt32(timeResultString) <= Convert.ToInt32(endTime) Then
                                    ReturnResult = True
                                    GoTo CheckForUnlockExit
                                End If
                            End If
                    End Select
                Next
            End If
        End If
CheckForUnlockExit:
        Return ReturnResult
    End Function
    '==============================================================
    Public Sub EmailAlertCheckByCardID(ByVal CardID As String, ByVal Location As String)
        ' Scans every EmailAlertsCards row. For each row whose CardID matches after trimming
        ' trailing whitespace, it starts a background thread that sends one alert, so two rows for
        ' the same card send two e-mails. Any error is swallowed so alerting cannot disturb card
        ' handling.
        Dim Access As New DataAccess
        Try
            Dim ds As New DataSet
            ds.Locale = System.Globalization.CultureInfo.InvariantCulture
            ds = Access.RetrieveCustomDataset("SELECT * FROM EmailAlertsCards", "EmailAlertsCards")
            Dim count As Integer = 0
            Do While count <= ds.Tables("EmailAlertsCards").Rows.Count - 1
                If (ds.Tables("EmailAlertsCards").Rows(count)("CardID").ToString.TrimEnd(Nothing)) = (CardID.TrimEnd(Nothing)) Then
                    Dim EmailTo As String = ds.Tables("EmailAlertsCards").Rows(count)("Email").ToString.Trim
                    Dim Comments As String = ds.Tables("EmailAlertsCards").Rows(count)("Comments").ToString.Trim
                    'start new thread 
                    Dim SendEmail As New Thread(AddressOf SendEmailAlert)
                    ' Background threads do not keep the process alive, so an alert still being
                    ' sent at shutdown can be lost.
                    SendEmail.IsBackground = True
                    Dim Subject As String = "TORRELIO Email Alert"
                    Dim msg As String = "Card ID " & CardID & " was used at " & Location & "." & vbCr & "Card Holder is: " & Access.LookupCardholderNameByCardID(CardID) & vbCr & "Comments: " & Comments
                    Dim EmailTo1 As String = EmailTo.Trim
                    Dim EmailFrom As String = Access.EmailFrom.Trim
                    ' The four fields travel as one string joined by NUL characters, the form that
                    ' SendEmailAlert splits apart.
                    Dim ParameterData As String = Subject & vbNullChar & msg & vbNullChar & EmailTo1 & vbNullChar & EmailFrom
                    SendEmail.Start(ParameterData)
                End If
                count = count + 1
            Loop
        Catch
        End Try
    End Sub
    '==============================================================
    Public Sub SendEmailAlert(ByVal EmailObject As Object)
        ' Splits the NUL-joined parameter into subject, body, recipient and sender, in that order,
        ' and passes an empty fifth argument to SendEmail.
        Dim Access As New DataAccess
        Dim EmailParameter As String() = Convert.ToString(EmailObject).Split(Chr(0))
        '((subject)(content)(to address)(from address))
        Access.SendEmail(EmailParameter(0), EmailParameter(1), EmailParameter(2), EmailParameter(3), "")
    End Sub

    '==============================================================
    Public Sub EmailAlertCheckByCardholderID(ByVal CardholderID As String, ByVal CardID As String, ByVal Location As String)
        ' Same scan as the card-ID version, over EmailAlertsCardholders matched by CardholderID.
        ' Only DataException is caught here, so other errors propagate to ReceiveCallback's
        ' catch-all.
        Dim Access As New DataAccess
        Try
            Dim ds As New DataSet
            ds.Locale = System.Globalization.CultureInfo.InvariantCulture
            ds = Access.RetrieveCustomDataset("SELECT * FROM EmailAlertsCardholders", "EmailAlertsCardholders")
            Dim count As Integer = 0
            Do While count <= ds.Tables("EmailAlertsCardholders").Rows.Count - 1
                If (ds.Tables("EmailAlertsCardholders").Rows(count)("CardholderID").ToString.TrimEnd(Nothing)) = (CardholderID.TrimEnd(Nothing)) Then
                    Dim EmailTo As String = ds.Tables("EmailAlertsCardholders").Rows(count)("Email").ToString.Trim
                    Dim Comments As String = ds.Tables("EmailAlertsCardholders").Rows(count)("Comments").ToString.Trim
                    'start new thread 
                    Dim SendEmail As New Thread(AddressOf SendEmailAlert)
                    SendEmail.IsBackground = True
                    ' The literal "Fingerprint" in place of a card ID selects a message that names
                    ' the cardholder instead of the card.
                    If CardID = "Fingerprint" Then
                        Dim Subject As String = "TORRELIO Email Alert"
                        Dim msg As String = "Users Finger: " & Access.LookupCardholderName(CardholderID) & " was presented at " & Location & "." & vbCr & "Comments: " & Comments
                        Dim EmailTo1 As String = EmailTo.Trim
                        Dim EmailFrom As String = Access.EmailFrom.Trim
                        Dim ParameterData As String = Subject & vbNullChar & msg & vbNullChar & EmailTo1 & vbNullChar & EmailFrom
                        SendEmail.Start(ParameterData)
                    Else
                        Dim Subject As String = "TORRELIO Email Alert"
                        Dim msg As String = "Card ID " & CardID & " was used at " & Location & "." & vbCr & "Card Holder is: " & Access.LookupCardholderNameByCardID(CardID) & vbCr & "Comments: " & Comments
                        Dim EmailTo1 As String = EmailTo.Trim
                        Dim EmailFrom As String = Access.EmailFrom.Trim
                        Dim ParameterData As String = Subject & vbNullChar & msg & vbNullChar & EmailTo1 & vbNullChar & EmailFrom
                        SendEmail.Start(ParameterData)
                    End If
                End If
                count = count + 1
            Loop
        Catch ex As System.Data.DataException
        End Try
    End Sub
    '==============================================================
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Closes the socket and disposes the three timers on the first call only; disposedValue
        ' makes later calls do nothing. The disposing argument is not consulted.
        If Not Me.disposedValue Then
            client.Close()
            TransmitTimer.Dispose()
            KeepAliveReviewTimer.Dispose()
            KeepAliveTransmitTimer.Dispose()
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Public disposal runs the same cleanup through Dispose(True).
    ''' </summary>
    Public Sub Dispose()
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Suppressing finalization tells the runtime no finalizer needs to run for this instance
        ' after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub

    '==============================================================
End Class
