Imports System.Data.OleDb
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Timers

''' <summary>
''' Each instance serves exactly one slot in the shared ConnectionThreadTable, ConnectionState,
''' SubQueueHigh and SubQueueLow tables. Dispose closes the socket and all three timers, which ends
''' both the tick loop and the keep-alive loop.
''' </summary>
Public Class TransmissionProcessorJ
    Implements IDisposable

    ''' <summary>
    ''' Set by every failure or shutdown path. It does no cleanup itself: the next SubQueueProcessor
    ''' tick sees it, logs, clears the slot's queues and disposes. The "W" and "Y" commands reset it
    ''' to False.
    ''' </summary>
    Private OKToTerminate As Boolean
    ''' <summary>
    ''' LockDown and PassageMode are changed only by the "227", "228" and "229" commands, and each
    ''' of those writes both flags. As a result they are never both True.
    ''' </summary>
    Private LockDown As Boolean
    Private PassageMode As Boolean
    ''' <summary>
    ''' True while the door is held open by its unlock schedule. It is set by the tick check or by a
    ''' first-person-in card, and cleared only by the tick check once the schedule period ends.
    ''' </summary>
    Private UnlockScheduleActive As Boolean
    ''' <summary>
    ''' While True, the tick check will not start the unlock schedule on its own. The first card
    ''' granted inside the schedule period starts it instead, in ReceiveCallback.
    ''' </summary>
    Private FirstPersonIn As Boolean
    ''' <summary>
    ''' Fires every 30 s and sends "V" so the device has something to answer.
    ''' </summary>
    Private KeepAliveUpdateTimer As Timer
    ''' <summary>
    ''' Fires every 120 s. If no data at all arrived since the previous review, it tears the
    ''' connection down.
    ''' </summary>
    Private KeepAliveReviewTimer As Timer
    ''' <summary>
    ''' Set to True by every completed receive and reset to False by each review. Example: data
    ''' arrives at 10 s and the review at 120 s clears the flag. If nothing arrives before the 240 s
    ''' review, the flag is still False and the connection is closed.
    ''' </summary>
    Private KeepAlive As Boolean

    ''' <summary>
    ''' remoteEP and client are replaced on each "Y" connect command. Send, Receive and Dispose
    ''' always work on the current client.
    ''' </summary>
    Dim remoteEP As IPEndPoint
    Dim client As Socket
    Dim TransmitTimer As Timer
    ''' <summary>
    ''' Index into the shared connection tables, set once in TransmitThreadStart. SubQueue enqueues
    ''' under this index, so it must be set before any command is queued.
    ''' </summary>
    Private ConnectionNumber As Integer
    Private deviceIP As String
    Private devicePort As Integer
    ''' <summary>
    ''' channeldescriptor is "ip:port", used only as the location text in connection log entries.
    ''' </summary>
    Private deviceID As String
    Private channeldescriptor As String
    ''' <summary>
    ''' DontLookupReturn and DontPost are one-shot flags consumed by the next non-empty line
    ''' ReceiveCallback reads. With DontLookupReturn True, that line is not treated as a card. With
    ''' DontPost also True, it is not logged either. Both are cleared after that single line.
    ''' </summary>
    Private DontLookupReturn As Boolean
    Private DontPost As Boolean

    ''' <summary>
    ''' Connect resets this before BeginConnect and waits on it. ConnectCallback sets it in its
    ''' Finally, so the waiting thread is released whether the connect succeeds or fails.
    ''' </summary>
    Private ReadOnly connectDone As New Threading.ManualResetEvent(False)
    Private ReadOnly remote As New DataAccess
    ''' <summary>
    ''' Throttles the unlock-schedule check in SubQueueProcessor. It is updated only when a check
    ''' actually runs.
    ''' </summary>
    Private lastScheduleCheck As Date = Date.Now
    ''' <summary>
    ''' Carries received text that has not yet ended in a carriage return from one receive to the
    ''' next. ReceiveCallback leaves it free of carriage returns whenever it returns.
    ''' </summary>
    Private PreviousPackets As String = ""

    ''' <summary>
    ''' Per-read state passed through BeginReceive. In VB, buffer(BufferSize) declares indexes 0 to
    ''' 256, but reads ask for only BufferSize (256) bytes at a time.
    ''' </summary>
    Public Class StateObject
        ' Client socket.
        Public workSocket As Socket
        ' Size of receive buffer.
        Public Const BufferSize As Integer = 256
        ' Receive buffer.
        Public buffer(BufferSize) As Byte
        ' Received data.
        Public sb As New StringBuilder
    End Class 'StateObject

    ''' <summary>
    ''' The Object parameter lets this run as a thread start with the connection number as argument.
    ''' All three timers have AutoReset = False, and each handler restarts its own timer when it
    ''' finishes, so a slow handler never overlaps its next run.
    ''' </summary>
    Public Sub TransmitThreadStart(ByVal WorkingConnNumber As Object)
        ConnectionNumber = Convert.ToInt32(WorkingConnNumber)
        ' The device ID comes from this connection's slot in the shared table. Teardown later
        ' writes "NULL" into the same slot to free it.
        deviceID = ConnectionThreadTable(ConnectionNumber)
        deviceIP = remote.LookupIPByDeviceID(deviceID)
        ' Convert.ToInt32 throws if the stored port is not numeric, so this method fails before
        ' any timer is created. ProcessHardwareCommand instead uses Val, which turns such a value
        ' into 0.
        devicePort = Convert.ToInt32(remote.LookupPortByDeviceID(deviceID).ToString.Trim)
        channeldescriptor = deviceIP & ":" & devicePort.ToString
        ' The 100 ms interval counts from the end of one SubQueueProcessor run to the next start,
        ' because that method restarts the timer as its last step.
        TransmitTimer = New Timer(100)
        AddHandler TransmitTimer.Elapsed, AddressOf SubQueueProcessor
        TransmitTimer.AutoReset = False
        TransmitTimer.Enabled = True
        KeepAliveUpdateTimer = New Timer(30000)
        AddHandler KeepAliveUpdateTimer.Elapsed, AddressOf KeepAliveMessageTransmit
        KeepAliveUpdateTimer.AutoReset = False
        KeepAliveUpdateTimer.Enabled = True
        ' At 120 s the review period spans four 30 s keep-alive sends, so a device that answers
        ' any of them keeps the connection alive.
        KeepAliveReviewTimer = New Timer(120000)
        AddHandler KeepAliveReviewTimer.Elapsed, AddressOf KeepAliveMessageReview
        KeepAliveReviewTimer.AutoReset = False
        KeepAliveReviewTimer.Enabled = True

        ' The fields already hold the timers. These calls only guarantee the objects stay
        ' reachable up to this point in the method.
        GC.KeepAlive(TransmitTimer)
        GC.KeepAlive(KeepAliveUpdateTimer)
        GC.KeepAlive(KeepAliveReviewTimer)

    End Sub

    ''' <summary>
    ''' Both flags are set before sending so the device's reply to "V" is swallowed by
    ''' ReceiveCallback: it is neither looked up as a card nor logged as a POST. The Finally
    ''' restarts the timer even if the send throws.
    ''' </summary>
    Private Sub KeepAliveMessageTransmit(source As Object, e As ElapsedEventArgs)
        Try
            DontLookupReturn = True
            DontPost = True
            Send("V")
        Catch ex As Exception
        Finally
            KeepAliveUpdateTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Alternates the flag: a True value is consumed and reset, and a False value means nothing was
    ''' received since the last review. Closing the socket makes any pending receive fail, and the
    ''' next tick then sees OKToTerminate and finishes the cleanup.
    ''' </summary>
    Private Sub KeepAliveMessageReview(source As Object, e As ElapsedEventArgs)
        Try
            If KeepAlive = True Then
                KeepAlive = False
            Else
                remote.Log("J Series keep alive failed to return.", "FAIL", 659, "", "", "", "", "", "", "", deviceIP, "", deviceIP, "", "", "")
                OKToTerminate = True
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                ConnectionState(ConnectionNumber) = False
                remote.SetDeviceReturnTime(deviceID, "NA")
                client.Close()
            End If
        Catch ex As Exception
        Finally
            KeepAliveReviewTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' High-priority items are always taken before low ones, and only one item is processed per
    ''' tick. With 100 ms between ticks, a backlog of 20 items therefore takes at least 2 s to
    ''' drain.
    ''' </summary>
    Private Sub SubQueueProcessor(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Try
            If SubQueueHigh(ConnectionNumber).Count > 0 Then
                Dim OutboundNonProcessedMessage As String() = SubQueueHigh(ConnectionNumber).Dequeue
                ProcessHardwareCommand(OutboundNonProcessedMessage)
            Else
                If SubQueueLow(ConnectionNumber).Count > 0 Then
                    Dim OutboundNonProcessedMessage As String() = SubQueueLow(ConnectionNumber).Dequeue
                    ProcessHardwareCommand(OutboundNonProcessedMessage)
                End If
            End If
            ' When termination is not requested, the schedule is checked. Otherwise the else
            ' branch performs the full teardown.
            If OKToTerminate = False Then
                ' The unlock schedule is rechecked at most once per second
                ' rather than on every tick, since each check queries the database.
                If Date.Now > lastScheduleCheck.AddSeconds(1) Then
                    ' Uses the first door ID recorded for this device, and checks the same door's
                    ' unlock schedule.
                    Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                    Dim scheduleActive As Boolean = UnlockSchedulePeriodOccurring(doorID)
                    ' The schedule unlock starts only on the transition into the period, and only
                    ' when the door is in normal mode without first-person-in. With
                    ' first-person-in enabled, ReceiveCallback starts it on the first granted card
                    ' instead.
                    If scheduleActive = True And UnlockScheduleActive = False And PassageMode = False And LockDown = False And FirstPersonIn = False Then
                        UnlockScheduleActive = True
                        Send("!00")
                        Send("]00")
                        Send("{00")
                        remote.Log("Door unlocked by schedule.", "SUCCESS", 440, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", remote.LookupDoorNameByDoorID(doorID).Trim, "", "", "")
                    End If
                    ' Ending does not test FirstPersonIn. A schedule unlock that a first-person-in
                    ' card started is therefore also ended here when the period closes.
                    If scheduleActive = False And UnlockScheduleActive = True And PassageMode = False And LockDown = False Then
                        UnlockScheduleActive = False
                        Send("*")
                        Send("}00")
                        Send("[00")
                        Send("*")
                        remote.Log("Door returned to normal operation by schedule.", "SUCCESS", 441, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", remote.LookupDoorNameByDoorID(doorID), "", "", "")
                    End If
                    lastScheduleCheck = Date.Now
                End If
            Else
                remote.Log("Connection process terminated.", "FAIL", 998, "", "", "", "", "", "", "", channeldescriptor, "", channeldescriptor, "", "", "")
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                ConnectionState(ConnectionNumber) = False
                SubQueueHigh(ConnectionNumber).Clear()
                SubQueueLow(ConnectionNumber).Clear()
                remote.SetDeviceReturnTime(deviceID, "NA")
                KeepAliveUpdateTimer.Dispose()
                KeepAliveReviewTimer.Dispose()
                Dispose(True)
                Exit Sub
            End If
            ' Restarting here, after all work, is what keeps the one-shot timer cycling.
            TransmitTimer.Start() 'Starts the subcarrier transfer process.
        Catch ex As Exception
            OKToTerminate = True
            remote.Log("Connection process terminated.", "FAIL", 998, "", "", "", "", "", "", "", channeldescriptor, "", channeldescriptor, "", "", "")
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            SubQueueHigh(ConnectionNumber).Clear()
            SubQueueLow(ConnectionNumber).Clear()
            remote.SetDeviceReturnTime(deviceID, "NA")
            KeepAliveUpdateTimer.Dispose()
            KeepAliveReviewTimer.Dispose()
            Dispose(True)
        End Try
    End Sub

    ''' <summary>
    ''' Packs the arguments into an 11-slot array (indexes 0 to 10) at fixed positions that
    ''' ProcessHardwareCommand reads: 2 command text, 3 log type, 5 command type, 7 message, 8
    ''' location. Only the exact string "HIGH" selects the high queue, and every other Priority
    ''' value, including "high", goes to the low queue.
    ''' </summary>
    Public Sub SubQueue(ByVal DeviceCommand As String, ByVal LogType As String, ByVal Priority As String, ByVal DeviceCommandType As String, ByVal Message As String, ByVal Location As String, ByVal VerifyString As String)
        Dim OutboundNonProcessedMessage(10) As String
        OutboundNonProcessedMessage(9) = VerifyString
        OutboundNonProcessedMessage(3) = LogType
        OutboundNonProcessedMessage(5) = DeviceCommandType
        OutboundNonProcessedMessage(7) = Message
        OutboundNonProcessedMessage(8) = Location
        OutboundNonProcessedMessage(2) = DeviceCommand
        If Priority = "HIGH" Then
            SubQueueHigh(ConnectionNumber).Enqueue(OutboundNonProcessedMessage)
        Else
            SubQueueLow(ConnectionNumber).Enqueue(OutboundNonProcessedMessage)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the timer thread, one queue item per call. The outer Select handles the
    ''' connection-control codes "W", "Z" and "Y". Every other code goes to the inner Select, and a
    ''' code matching none of its cases only updates the device return time.
    ''' </summary>
    Private Sub ProcessHardwareCommand(ByVal SubQueueItem As String())
        Dim CommandStartTime As DateTime = DateTime.Now 'Init the command timer
        Dim Message As String = SubQueueItem(7)
        Dim CommandType As String = SubQueueItem(5)
        Dim LogType As String = SubQueueItem(3)
        Dim Location As String = SubQueueItem(8)
        Dim deviceCommand As String = SubQueueItem(2)
        ' IP and port are looked up again from the device currently in the slot, not taken from
        ' the fields set at start. Val turns a non-numeric port into 0 instead of throwing.
        Dim ipAddress As String = remote.LookupIPByDeviceID(ConnectionThreadTable(ConnectionNumber))
        Dim devicePort As Integer = CInt(Val(remote.LookupPortByDeviceID(ConnectionThreadTable(ConnectionNumber)).ToString.Trim))
        ' A Nothing command type becomes "", which falls through both Selects without doing
        ' anything.
        If CommandType Is Nothing Then
            CommandType = ""
        End If

        Select Case CommandType
            Case "W"
                'wait
                OKToTerminate = False
            ' The two commands are handed to the socket before it is closed. The next tick sees
            ' OKToTerminate and completes the cleanup.
            Case "Z"
                'permanent action
                Send("{00")
                Send("[00")
                OKToTerminate = True
                ConnectionThreadTable(ConnectionNumber) = "NULL"
                ConnectionState(ConnectionNumber) = False
                remote.SetDeviceReturnTime(deviceID, "NA")
                If Not (client Is Nothing) Then
                    client.Close()
                End If
            ' Connect blocks until the TCP connect finishes, and the two commands follow only
            ' after it. A FormatException from a bad IP string is not caught here and reaches
            ' SubQueueProcessor's Catch, which tears the connection down.
            Case "Y"
                'connection
                Try
                    OKToTerminate = False
                    Connect(ipAddress, devicePort)
                    Send("}00")
                    Send("[00")
                Catch excp As SocketException
                    ConnectionThreadTable(ConnectionNumber) = "NULL"
                    ConnectionState(ConnectionNumber) = False
                    OKToTerminate = True
                    remote.SetDeviceReturnTime(deviceID, "NA")
                End Try
            ' Numeric command types. "207" only logs, "225" and "226" only flip FirstPersonIn, and
            ' the remaining cases send commands to the device.
            Case Else
                'execute in CommandType case statement
                Select Case CommandType
                    Case "207"
                        'TORRELIOServer started, computer restarted.
                        If String.IsNullOrEmpty(Location) Then
                            Location = ipAddress
                        End If
                        remote.Log(Message, LogType, 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")
                    ' Setting PassageMode and clearing LockDown together keeps the two modes
                    ' exclusive. It also makes the schedule check and card grants stop sending
                    ' door commands.
                    Case "227"
                        'Set the door mode to passage
                        Send("!00")
                        Send("<00")
                        Send("{00")
                        Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                        remote.Log("Door set to passage mode.", "SUCCESS", 451, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", ipAddress, "", "", "")
                        PassageMode = True
                        LockDown = False
                    ' Starts another read on the current socket. Receive also logs "Connection
                    ' established" and marks the slot connected again.
                    Case "224"
                        Receive(client)
                    ' Passes the queued command text through unchanged. Only DontLookupReturn is
                    ' set, so the device's reply is logged as a POST instead of being looked up as
                    ' a card.
                    Case "201"
                        DontLookupReturn = True
                        Send(deviceCommand)
                    Case "225"
                        'enable first person in.
                        FirstPersonIn = True
                        Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                        remote.Log("First person in feature enabled.", "SUCCESS", 0, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", remote.LookupDoorNameByDoorID(doorID), "", "", "")
                    Case "226"
                        'disable first person in.
                        FirstPersonIn = False
                        Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                        remote.Log("First person in feature disabled.", "SUCCESS", 0, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", remote.LookupDoorNameByDoorID(doorID), "", "", "")
                    ' Sets LockDown and clears PassageMode. While LockDown is True, card grants
                    ' and the schedule unlock are refused.
                    Case "228"
                        Send("*")
                        Send("(00")
                        Send("[00")
                        Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                        remote.Log("Door set to lockdown mode.", "SUCCESS", 452, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", ipAddress, "", "", "")
                        PassageMode = False
                        LockDown = True
                    ' Clears both modes, which returns the door to normal card handling.
                    Case "229"
                        Send("*")
                        Send("}00")
                        Send("[00")
                        Dim doorID As String = remote.RetrieveDoorID(deviceID, 0)
                        remote.Log("Door set to normal operation.", "SUCCESS", 453, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(doorID), "", ipAddress, "", "", "")
                        PassageMode = False
                        LockDown = False
                    ' Manual grant request. The checks run in order: lockdown, then passage mode,
                    ' then an active unlock schedule, and any of them blocks the send. Otherwise
                    ' deviceCommand is padded to two characters, so "5" sends "!05" and then
                    ' "<05".
                    Case "230"
                        If LockDown = True Then
                            remote.Log(Date.Now, "Cannot grant access to valid ID, door is in lock-down mode.", "Success", 437, ipAddress, devicePort.ToString, "", "", "0", "", "", Location, "", "", "", "", "")
                        Else
                            If PassageMode = True Then
                                remote.Log(Date.Now, "Cannot grant access, door is already in passage mode.", "Success", 438, ipAddress, devicePort.ToString,,, "0", "",, Location)
                            Else
                                If UnlockScheduleActive = True Then
                                    'grant access cannot be completed because unlock schedule is active
                                    remote.Log(Date.Now, "Access granted during unlock schedule.", "Success", 439, ipAddress, devicePort.ToString, "", "", "0", "",, Location)
                                Else
                                    Send("!" + deviceCommand.PadLeft(2, "0"))
                                    Send("<" + deviceCommand.PadLeft(2, "0"))
                                End If
                            End If
                        End If
                End Select
        End Select
        ' The duration runs from the start of this method. Because sends are asynchronous, it
        ' mainly counts the lookups and queue handling. Example: 37.6 ms rounds through CInt to 38
        ' and is stored as "38 ms.". A failure here is ignored so the next tick still runs.
        Try
            Dim Duration As Integer = CInt(DateTime.Now.Subtract(CommandStartTime).TotalMilliseconds)
            remote.SetDeviceReturnTime(deviceID, Duration.ToString & " ms.")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh socket for each call. IPAddress.Parse accepts only a literal address, not a
    ''' host name.
    ''' </summary>
    Private Sub Connect(ByVal ip As String, ByVal port As Integer)
        Try
            connectDone.Reset()

            ' Parse the IP address(s) passed as a parameter.
            Dim ipAddress As IPAddress = IPAddress.Parse(ip)

            ' Create the end point.
            remoteEP = New IPEndPoint(ipAddress, port)

            ' Create the TCP/IP socket.
            client = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            ' Disable lingering - if socket is closed and recreated within the TIME_WAIT
            ' period bad things happen.
            client.LingerState.Enabled = False

            ' Connect to the remote device.
            client.BeginConnect(remoteEP, New AsyncCallback(AddressOf ConnectCallback), client)
            ' Waits with no timeout. Because TransmitTimer is one-shot and restarts only after the
            ' tick returns, no other tick runs while this waits.
            connectDone.WaitOne()
            ' After a failed connect, ConnectCallback has already closed the socket, so Receive
            ' finds it not connected and sets OKToTerminate.
            Receive(client)
        Catch obdex As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. On failure it logs and disposes the whole instance. The
    ''' Finally always releases Connect's wait.
    ''' </summary>
    Private Sub ConnectCallback(ByVal ar As IAsyncResult)
        ' Retrieve the socket from the state object.
        Dim client As Socket = CType(ar.AsyncState, Socket)

        ' Complete the connection.
        Try
            client.EndConnect(ar)
        Catch
            remote.LookupIPByDeviceID(ConnectionThreadTable(ConnectionNumber))
            remote.Log("Unable to connect to end point.", "FAIL", 663, "", "", "", "", "", "", "", channeldescriptor, "", "", "", "", "")
            Dispose(True)
        Finally
            connectDone.Set()
        End Try
    End Sub

    ''' <summary>
    ''' ASCII encoding turns any non-ASCII character into '?'. When there is no client, or it is not
    ''' connected, the data is dropped without an error. BeginSend returns at once, so several sends
    ''' can be in flight together.
    ''' </summary>
    Private Sub SendData(ByVal client As Socket, ByVal data As String)
        ' Convert the string data to byte data using ASCII encoding.
        Try
            Dim byteData As Byte()
            byteData = System.Text.Encoding.ASCII.GetBytes(data)

            ' Begin sending the data to the remote device.
            If Not client Is Nothing Then
                If client.Connected Then
                    client.BeginSend(byteData, 0, byteData.Length, 0, New AsyncCallback(AddressOf SendCallback), client)
                End If
            End If
        Catch obdex As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
        End Try
    End Sub

    ''' <summary>
    ''' Completes a send. A disposed or failed socket marks the connection for teardown on the next
    ''' tick.
    ''' </summary>
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        ' Retrieve the socket from the state object.
        Try
            Dim client As Socket = CType(ar.AsyncState, Socket)

            ' Complete sending the data to the remote device.
            Dim bytesSent As Integer = client.EndSend(ar)
        Catch obdex As Exception When TypeOf obdex Is ObjectDisposedException OrElse TypeOf obdex Is SocketException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
        End Try
    End Sub

    ''' <summary>
    ''' Every command is terminated by a carriage return. Callers that embed carriage returns, as in
    ''' the card-grant path, send several commands in one write, each with its own terminator.
    ''' </summary>
    Private Sub Send(ByVal data As String)
        data = data + ControlChars.Cr

        ' Send test data to the remote device.
        SendData(client, data)
    End Sub

    ''' <summary>
    ''' Each call starts a new read chain with its own StateObject. ReceiveCallback keeps the chain
    ''' going until a read returns zero bytes or the socket is no longer connected.
    ''' </summary>
    Private Sub Receive(ByVal client As Socket)
        ' Create the state object.
        Dim state As New StateObject
        state.workSocket = client

        ' Begin receiving the data from the remote device.
        If client.Connected = True Then
            client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
            ConnectionState(ConnectionNumber) = True
            remote.Log("Connection established.", "SUCCESS", 999, "", "", "", "", "", "", "", channeldescriptor, "", channeldescriptor, "", "", "")
        Else
            OKToTerminate = True
        End If
    End Sub

    ''' <summary>
    ''' Accumulates text in PreviousPackets and processes one carriage-return-terminated line per
    ''' loop pass. Example: with nothing pending and the chunk "1234\r56", the first pass appends
    ''' the chunk. The second pass takes "1234" as a line and leaves "56", and the loop ends because
    ''' no carriage return remains, so "56" waits for the next read.
    ''' </summary>
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        ' Retrieve the state object and the client socket from the asynchronous state object.
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim client As Socket = state.workSocket
        Dim bytesRead As Integer = 0

        Try
            ' Read data from the remote device.
            bytesRead = client.EndReceive(ar)
            ' There might be more data, so store the data received so far.
            Dim ConstructedString As String = Encoding.ASCII.GetString(state.buffer, 0, bytesRead)
            ' Any completed read counts for the keep-alive review, including a zero-byte read from
            ' a remote close.
            KeepAlive = True
            Do
                ' On entry PreviousPackets holds no carriage return, so the first pass always
                ' takes this branch. Later passes append ConstructedString, which is "" by then.
                If PreviousPackets.IndexOf(ControlChars.Cr) = -1 Then
                    PreviousPackets += ConstructedString
                Else
                    PreviousPackets += ConstructedString
                    Dim WorkingTransactionString As String = PreviousPackets.Substring(0, PreviousPackets.IndexOf(ControlChars.Cr))
                    PreviousPackets = PreviousPackets.Substring(PreviousPackets.IndexOf(ControlChars.Cr) + 1)
                    ' A remainder of exactly one carriage return is dropped. "A\r\r" thus yields
                    ' the line "A" and leaves nothing pending.
                    If PreviousPackets = Convert.ToString(ControlChars.Cr) Then
                        PreviousPackets = ""
                    End If
                    If WorkingTransactionString <> "" Then
                        ' The first non-empty line after a flagged send is consumed as that send's
                        ' reply, whichever line it actually is. The flags are then reset for the
                        ' next line.
                        If DontLookupReturn = True Then
                            If DontPost = False Then
                                remote.Log(WorkingTransactionString.Trim, "POST", 0, "", "", "", "", "", "", "", "", "", deviceIP, "", "", "")  'log post.
                            End If
                            DontLookupReturn = False
                            DontPost = False
                        Else
                            ' All name and ID lookups happen before LookupCode, so the log entries
                            ' below have the door, cardholder and delay values available.
                            Dim outboundDoorID As String = remote.RetrieveDoorID(ConnectionThreadTable(ConnectionNumber), 0).Trim
                            Dim outboundDelay As String = remote.LookupUnlockDelayForDoor(outboundDoorID).Trim
                            Dim outboundDoorName As String = remote.LookupDoorNameByDoorID(outboundDoorID).Trim()
                            Dim cardholderid As String = remote.LookupCardholderIDByCardID(WorkingTransactionString.Trim)
                            Dim CardholderName As String = remote.LookupCardholderName(cardholderid)
                            Dim outbound() As String = LookupCode(WorkingTransactionString.Trim, outboundDoorID)
                            Dim CommandString As String = outbound(0)
                            Dim AuditString As String = outbound(1)
                            ' LookupCode returns "1" to grant. Even then, lockdown, passage mode
                            ' and an active unlock schedule each stop the door commands and only
                            ' log the card.
                            If CommandString = "1" Then
                                If LockDown = True Then
                                    remote.Log(Date.Now, "Cannot grant access to valid card, door is in lock-down mode, ID: " + WorkingTransactionString.Trim, "Success", 420, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName, "", "", cardholderid, outboundDoorID, "")
                                ElseIf PassageMode = True Then
                                    remote.Log(Date.Now, "Cannot grant access to valid card, door is in passage mode, ID: " + WorkingTransactionString.Trim, "Success", 421, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                Else
                                    'grant access
                                    If UnlockScheduleActive = True Then
                                        'grant access cannot be completed because unlock schedule is active
                                        remote.Log(Date.Now, "Access granted during unlock schedule, ID: " + WorkingTransactionString.Trim, "Success", 422, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Else
                                        'grant access can be completed
                                        remote.Log(Date.Now, "Access Granted, Card ID: " + WorkingTransactionString.Trim, "Success", 400, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                        ' Sends three carriage-return-separated commands in one
                                        ' write, with the door's delay padded to two digits.
                                        ' Example: delay "5" sends "!05\r<05\r}00\r".
                                        Send("!" + outboundDelay.PadLeft(2, "0") + ControlChars.Cr + "<" + outboundDelay.PadLeft(2, "0") + ControlChars.Cr + "}00")
                                        ' While first-person-in is on, the tick check never starts
                                        ' the schedule unlock. The first granted card inside the
                                        ' schedule period starts it here instead.
                                        If FirstPersonIn = True And PassageMode = False And LockDown = False Then
                                            If UnlockSchedulePeriodOccurring(outboundDoorID) = True Then
                                                If UnlockScheduleActive = False Then
                                                    UnlockScheduleActive = True
                                                    Send("!00")
                                                    Send("]00")
                                                    Send("{00")
                                                    remote.Log("Door unlocked by schedule.", "SUCCESS", 440, "", "", "", "", "", "", "", remote.LookupDoorNameByDoorID(outboundDoorID), "", remote.LookupDoorNameByDoorID(outboundDoorID).Trim, "", "", "")
                                                End If
                                            End If
                                        End If
                                        ' Email alerts are checked only for granted or denied
                                        ' cards, not for cards refused because of lockdown,
                                        ' passage mode or an active schedule.
                                        EmailAlertCheckByCardID(WorkingTransactionString.Trim, remote.RetrieveDoorName(deviceID, 0))
                                        EmailAlertCheckByCardholderID(cardholderid, WorkingTransactionString.Trim, remote.RetrieveDoorName(deviceID, 0))
                                    End If
                                End If
                            Else
                                'deny access
                                If LockDown = False And PassageMode = False And UnlockScheduleActive = False Then
                                    Send(")" + outboundDelay.PadLeft(2, "0") + ControlChars.Cr + "[00")
                                End If
                                ' LookupCode returns "" when the card row is missing and "CODE NOT
                                ' FOUND" when no access level matches. Both fall to Case Else and
                                ' are logged like an invalid card.
                                Select Case AuditString
                                    Case Is = "CARD NOT ACTIVE"
                                        remote.Log(Date.Now, "Access denied, ID status not active, ID: " + WorkingTransactionString.Trim, "Fail", 403, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Case Is = "CARD EXPIRED"
                                        remote.Log(Date.Now, "Access denied, ID expired, ID: " + WorkingTransactionString.Trim, "Fail", 404, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Case Is = "INVALID SCHEDULE"
                                        remote.Log(Date.Now, "Access denied, access denied by schedule, ID: " + WorkingTransactionString.Trim, "Fail", 402, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Case Is = "CARD NOT FOUND"
                                        remote.Log(Date.Now, "Access denied, invalid ID: " + WorkingTransactionString.Trim, "Fail", 401, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Case "RESWIPE INTERVAL ENFORCED"
                                        remote.Log(Date.Now, "Access denied, interval suppression enforced on ID: " + WorkingTransactionString.Trim, "FAIL", 405, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                    Case Else
                                        remote.Log(Date.Now, "Access denied, invalid ID: " + WorkingTransactionString.Trim, "Fail", 401, deviceIP, devicePort.ToString, "", "", "0", WorkingTransactionString.Trim, CardholderName, outboundDoorName,, "", cardholderid, outboundDoorID, "")
                                End Select
                                EmailAlertCheckByCardID(WorkingTransactionString.Trim, remote.RetrieveDoorName(deviceID, 0))
                                EmailAlertCheckByCardholderID(cardholderid, WorkingTransactionString.Trim, remote.RetrieveDoorName(deviceID, 0))
                            End If
                        End If
                    End If
                End If
                ' Cleared so later passes only drain lines already held in PreviousPackets.
                ConstructedString = ""
            Loop Until PreviousPackets.IndexOf(ControlChars.Cr) = -1
        Catch obdex As SocketException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
            client.Close()
        Catch obdex As ObjectDisposedException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
            client.Close()
        Catch obdex As System.IO.IOException
            OKToTerminate = True
            ConnectionThreadTable(ConnectionNumber) = "NULL"
            ConnectionState(ConnectionNumber) = False
            remote.SetDeviceReturnTime(deviceID, "NA")
            client.Close()
        Catch obdex As ArgumentOutOfRangeException
            'no data received.
        Catch excp As Exception
        Finally
            ' ... Otherwise, continue listening for incoming data.
            If bytesRead <> 0 Then
                If Not client Is Nothing Then
                    If client.Connected Then
                        If Not client Is Nothing Then
                            client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
                        End If
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Decides access for one card at one door. Checks run in order: card exists, status "Active",
    ''' expiry, reswipe interval, access-level match, "Always"/"Never" schedule, recurring holiday,
    ''' event holiday, and finally weekday intervals. Every exit jumps to end1, which returns {"1"
    ''' or "0", audit reason, ""}.
    ''' </summary>
    Private Function LookupCode(ByVal CardID As String, ByVal doorID As String) As String()
        Dim access As New DataAccess
        Dim grantAccess As Boolean = False
        Dim auditString As String = String.Empty
        'commandstring 0 = deny access, 1 = grant access, 2 = deny any cards but this one
        'audit string specifies reason for failure.
        Dim CardCheck As DataSet = access.RetrieveCustomDataset("SELECT CardID,AccessLevel,Status,CardExpires,ExpirationDate FROM Cards WHERE CardID = '" & Replace(CardID.Trim, "'", "''") & "'", "Cards")
        ' With no card row, the audit reason stays "".
        If CardCheck.Tables("Cards").Rows.Count = 0 Then
            GoTo end1
        End If
        'proceed if card is valid
        Dim Status As String = CardCheck.Tables("Cards").Rows(0).Item("Status").ToString.Trim
        Dim AccessLevel As String = CardCheck.Tables("Cards").Rows(0).Item("AccessLevel").ToString.Trim

        If Status <> "Active" Then
            ''''CARD NOT ACTIVE.
            grantAccess = False
            auditString = "CARD NOT ACTIVE"
            GoTo end1
        End If
        Dim Expires As Boolean = Convert.ToBoolean(CardCheck.Tables("Cards").Rows(0).Item("CardExpires"))
        If Expires = True Then     'expires is true
            ' A card whose expiration time has already passed is denied.
            Dim ExpDate As Date = CardCheck.Tables("Cards").Rows(0).Item("ExpirationDate")
            If ExpDate < Date.Now Then
                ''''CARD EXPIRED.
                grantAccess = False
                auditString = "CARD EXPIRED"
                GoTo end1
            End If
        End If
        'checks for reswipe interval option on doors.  If the door is set to not allow that cardholder to return within a specified interval, it sets it to be ensured.
        Try
            ' Property4 holds "<number> <unit>". Example: "10 Minute(s)" gives delayvalue "10" and
            ' unit "Minute(s)", so ReswipeEndTime becomes now minus 10 minutes. A value with no
            ' space makes Substring throw, and the empty Catch below then skips the reswipe check
            ' entirely.
            Dim smselect As String = "SELECT DoorID,Property4 FROM Doors WHERE DoorID = '" & Replace(doorID, "'", "''") & "';"
            Dim sm As String = Convert.ToString(access.RetrieveCustomDataset(smselect, "Doors").Tables(0).Rows(0).Item("Property4")).Trim
            If String.IsNullOrEmpty(sm) = False Then
                Dim spacevalue As Integer = sm.IndexOf(" ")
                Dim delayvalue As String = sm.Substring(0, spacevalue)
                Dim mm As String = sm.Substring(spacevalue + 1)
                Dim ReswipeEndTime As New Date
                ' An unrecognised unit leaves ReswipeEndTime at Date's minimum value, so the whole
                ' grant history of the card is considered.
                ReswipeEndTime = Nothing
                Select Case mm
                    Case Is = "Second(s)"
                        ReswipeEndTime = Date.Now.AddSeconds(-delayvalue)
                    Case Is = "Minute(s)"
                        ReswipeEndTime = Date.Now.AddMinutes(-delayvalue)
                    Case Is = "Hour(s)"
                        ReswipeEndTime = Date.Now.AddHours(-delayvalue)
                    Case Is = "Day(s)"
                        ReswipeEndTime = Date.Now.AddDays(-delayvalue)
                    Case Is = "Month(s)"
                        ReswipeEndTime = Date.Now.AddMonths(-Convert.ToInt32(delayvalue))
                    Case Is = "Year(s)"
                        ReswipeEndTime = Date.Now.AddYears(-Convert.ToInt32(delayvalue))
                End Select
                ' Finds this card's earlier grants, ActionID 400, the same ID logged on a real
                ' grant in ReceiveCallback, since ReswipeEndTime. The timestamp is compared as
                ' text built with the current culture's short date and long time formats.
                Dim checkReswipeHistory As DataSet = access.RetrieveCustomDataset("SELECT HardwareTimestamp,DoorID,CardID,ActionID FROM History WHERE ActionID='400' AND CardID = '" & Replace(CardID, "'", "''") & "' AND HardwareTimestamp >= '" & ReswipeEndTime.ToShortDateString & " " & ReswipeEndTime.ToLongTimeString & "';", "History")
                If checkReswipeHistory.Tables(0).Rows.Count > 0 Then
                    ' Marks grant rows at doors without a reswipe interval as deleted, so they
                    ' cannot block this swipe.
                    For x As Integer = 0 To checkReswipeHistory.Tables(0).Rows.Count - 1
                        Dim filterdoorID As String = Convert.ToString(checkReswipeHistory.Tables(0).Rows(x).Item("DoorID")).Trim
                        Dim swipecheck As String = access.GetDoorReswipeInterval(filterdoorID).Trim
                        If String.IsNullOrEmpty(swipecheck) = True Then
                            'can be swiped again
                            checkReswipeHistory.Tables(0).Rows(x).Delete()
                        End If
                    Next
                End If
                ' The test here uses the current door's interval, not the history row's door. Any
                ' remaining row therefore denies when this door's interval is non-empty.
                If checkReswipeHistory.Tables(0).Rows.Count > 0 Then
                    For y As Integer = 0 To checkReswipeHistory.Tables(0).Rows.Count - 1
                        If checkReswipeHistory.Tables(0).Rows(y).RowState = DataRowState.Deleted Then Continue For
                        Dim historydoorID As String = Convert.ToString(checkReswipeHistory.Tables(0).Rows(y).Item("DoorID")).Trim
                        Dim swipecheck As String = access.GetDoorReswipeInterval(doorID)
                        If String.IsNullOrEmpty(swipecheck) = False Then
                            'found an instance that would preclude access
                            grantAccess = False
                            auditString = "RESWIPE INTERVAL ENFORCED"
                            GoTo end1
                        End If
                    Next
                End If
            End If
        Catch
        End Try
        'compare door's listed by access level on card.
        Dim strselect As String = "SELECT * FROM AccessLevelMatrix WHERE AccessLevelID ='" & Replace(AccessLevel, "'", "''") & "' AND DoorID ='" & Replace(doorID, "'", "''") & "'"
        Dim Accessleveltable As DataSet = access.RetrieveCustomDataset(strselect, "AccessLevelMatrix")
        Accessleveltable.Locale = System.Globalization.CultureInfo.InvariantCulture

        If Accessleveltable.Tables("AccessLevelMatrix").Rows.Count > 0 Then    'we have found an access level match on that door.
            Dim Schedule As String = Accessleveltable.Tables("AccessLevelMatrix").Rows(0).Item("ScheduleID").ToString.Trim    'retrieve the schedule id.
            If Schedule = "Always" Then
                grantAccess = True
                GoTo end1
            End If
            If Schedule = "Never" Then
                grantAccess = False
                auditString = "INVALID SCHEDULE"
                GoTo end1
            End If

            ' Times in this method are compared as integers built from the hour and two-digit
            ' minute. Example: 9:05 becomes 905 and 14:30 becomes 1430, and both ends of an
            ' interval are inclusive.
            Dim CardScheduleTable As DataSet = access.RetrieveCustomDataset("SELECT * FROM Schedules WHERE ScheduleID = '" & Replace(Schedule, "'", "''") & "'", "Schedules")
            CardScheduleTable.Locale = System.Globalization.CultureInfo.InvariantCulture
            Dim strstarttime As String
            Dim strendtime As String

            'bound holiday check
            'Get Recurring holidays.
            Dim RecurringHoliday As DataSet = access.RetrieveCustomDataset("SELECT StartMonth,StartDate,StartTime,EndMonth,EndDate,EndTime FROM RecurringHolidays", "RecurringHolidays")
            RecurringHoliday.Locale = System.Globalization.CultureInfo.InvariantCulture
            Dim holidayHit As Boolean = False

            ' Example: a row from Dec 24, time 0, to Dec 26, time 2359, checked on Dec 25 at
            ' 10:00. Month 12 >= 12, day 25 >= 24, and time 1000 >= 0. The month equals EndMonth
            ' and 25 < 26, so the row hits.
            If RecurringHoliday.Tables("RecurringHolidays").Rows.Count > 0 Then
                Dim Month As Integer = Date.Now.Month
                Dim DayOfMonth As Integer = Date.Now.Day
                For hol As Integer = 0 To RecurringHoliday.Tables("RecurringHolidays").Rows.Count - 1
                    Dim StartMonth As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("StartMonth"))
                    ' Month, day and time are each compared on their own, not as one date value. A
                    ' row hits only when the start has been reached and the end test
                    ' passes.
                    If Month >= StartMonth Then
                        Dim StartDate As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("StartDate"))
                        If DayOfMonth >= StartDate Or Month > StartMonth Then
                            Dim StartTime As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("StartTime"))
                            Dim localNow As Date = Date.Now.ToLocalTime
                            Dim currentTime As String = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= StartTime Or Month > StartMonth Or DayOfMonth > StartDate Then
                                Dim EndMonth As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("EndMonth"))
                                If Month < EndMonth Then
                                    holidayHit = True
                                End If
                                If Month = EndMonth Then
                                    Dim EndDate As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("EndDate"))
                                    If DayOfMonth < EndDate Then
                                        holidayHit = True
                                    End If
                                    If DayOfMonth = EndDate Then
                                        Dim EndTime As Integer = Convert.ToInt32(RecurringHoliday.Tables("RecurringHolidays").Rows(hol)("EndTime"))
                                        localNow = Date.Now.ToLocalTime
                                        currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                        If Convert.ToInt32(currentTime) <= EndTime Then
                                            holidayHit = True
                                        End If
                                    End If
                                End If
                                ' On a holiday, only intervals whose Hol flag is set are tried. If
                                ' none of them covers the current time, evaluation continues, and
                                ' the event-holiday and weekday checks can still grant.
                                If holidayHit = True Then
                                    'here we need to set up for holiday codes.
                                    For holCheck As Integer = 1 To 8
                                        strstarttime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & holCheck.ToString & "Start").ToString.Trim
                                        strendtime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & holCheck.ToString & "End").ToString.Trim
                                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Hol" & holCheck.ToString)) Then
                                            localNow = Date.Now.ToLocalTime
                                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                                grantAccess = True
                                                GoTo end1
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            'end bound holiday

            'begin event holiday.
            Dim EventHoliday As DataSet = access.RetrieveCustomDataset("SELECT StartDate,EndDate FROM EventHolidays", "EventHolidays")
            EventHoliday.Locale = System.Globalization.CultureInfo.InvariantCulture
            Dim EventCheck As Boolean = False

            ' An event holiday is in effect when now is strictly after its start and not after its
            ' end. The first such row is enough.
            If EventHoliday.Tables("EventHolidays").Rows.Count > 0 Then
                For EV As Integer = 0 To EventHoliday.Tables("EventHolidays").Rows.Count - 1
                    Dim Evdate1 As Date = EventHoliday.Tables("EventHolidays").Rows(EV).Item("StartDate")
                    Dim Evdate2 As Date = EventHoliday.Tables("EventHolidays").Rows(EV).Item("EndDate")
                    If Evdate1 < Date.Now And Evdate2 >= Date.Now Then
                        EventCheck = True
                        Exit For
                    End If
                Next
            End If
            If EventCheck = True Then
                For holCheck As Integer = 1 To 8
                    strstarttime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & holCheck.ToString & "Start").ToString.Trim
                    strendtime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & holCheck.ToString & "End").ToString.Trim
                    If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Hol" & holCheck.ToString)) Then
                        Dim localNow As Date = Date.Now.ToLocalTime
                        Dim currentTime As String = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                        If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                            'here we have a valid code for the day of the week.  Transmit open door.
                            grantAccess = True
                            GoTo end1
                        End If
                    End If
                Next
            End If
            'end event holiday

            Dim daynumber As Integer = Date.Now.DayOfWeek
            For Integ As Integer = 1 To 8
                Dim currentTime As String                'beginning integer section
                strstarttime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & Integ.ToString & "Start").ToString.Trim         'assign the first values start and end time.
                strendtime = CardScheduleTable.Tables("Schedules").Rows(0)("Interval" & Integ.ToString & "End").ToString.Trim
                Select Case daynumber
                    Case Is = 0     'sunday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Sun" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 1 'monday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Mon" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 2 'tuesday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Tue" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 3 'wednesday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Wed" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 4 'thursday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Thu" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 5 'friday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Fri" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                    Case Is = 6 'saturday
                        If Convert.ToBoolean(CardScheduleTable.Tables("Schedules").Rows(0)("Sat" & Integ.ToString)) = True Then
                            Dim localNow As Date = Date.Now.ToLocalTime
                            currentTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                            If Convert.ToInt32(currentTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(currentTime) <= Convert.ToInt32(strendtime) Then
                                'here we have a valid code for the day of the week.  Transmit open door.
                                grantAccess = True
                                GoTo end1
                            End If
                        End If
                End Select
            Next

        Else    'we found no access level match on that door.
            'deny access.
            grantAccess = False
            auditString = "CODE NOT FOUND"
        End If
' Every path ends here. Card-not-found and time-not-covered paths leave grantAccess False and
' return "0".
end1:
        Dim returnString As String() = {"", "", ""}
        returnString(1) = auditString
        If grantAccess = True Then
            returnString(0) = "1"
        Else
            returnString(0) = "0"
        End If
        Return returnString

    End Function

    ''' <summary>
    ''' Uses the door's first UnlockSchedules row and the same weekday interval rules as LookupCode,
    ''' without holiday handling. A door with no unlock schedule, or whose schedule ID has no row,
    ''' returns False.
    ''' </summary>
    Public Function UnlockSchedulePeriodOccurring(ByVal doorID As String) As Boolean
        'returns true if the period is in session, else returns false.
        Dim ScheduleInSession As Boolean = False
        Dim access As New DataAccess
        Dim UnlockNamesTable As DataSet = access.RetrieveCustomDataset("SELECT * FROM UnlockSchedules WHERE DoorID = '" & Replace(doorID, "'", "''") & "'", "UnlockSchedules")
        If UnlockNamesTable.Tables("UnlockSchedules").Rows.Count > 0 Then
            Dim scheduleID As String = UnlockNamesTable.Tables("UnlockSchedules").Rows(0).Item("ScheduleID").ToString.Trim
            Dim ScheduleTable As DataSet = access.RetrieveCustomDataset("SELECT * FROM Schedules WHERE ScheduleID = '" & Replace(scheduleID, "'", "''") & "'", "Schedules")
            If ScheduleTable.Tables("Schedules").Rows.Count > 0 Then
                Dim CaptureTime As String
                Dim DayNumber As Integer = Date.Now.DayOfWeek
                For x As Integer = 1 To 8
                    Dim strstarttime As String = ScheduleTable.Tables("Schedules").Rows(0)("Interval" & x.ToString & "Start").ToString.Trim
                    Dim strendtime As String = ScheduleTable.Tables("Schedules").Rows(0)("Interval" & x.ToString & "End").ToString.Trim
                    ' Exit For stops at the first enabled interval covering the current time.
                    ' Example: on a Monday at 8:30 with Mon1 set and Interval1 from 800 to 1700,
                    ' 830 falls inside and the method returns True.
                    Select Case DayNumber
                        Case Is = 0     'sunday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Sun" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 1 'monday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Mon" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 2 'tuesday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Tue" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 3 'wednesday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Wed" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 4 'thursday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Thu" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 5 'friday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Fri" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                        Case Is = 6 'saturday
                            If Convert.ToBoolean(ScheduleTable.Tables("Schedules").Rows(0)("Sat" & x.ToString)) = True Then
                                Dim localNow As Date = Date.Now.ToLocalTime
                                CaptureTime = localNow.Hour.ToString & localNow.Minute.ToString.PadLeft(2, "0")
                                If Convert.ToInt32(CaptureTime) >= Convert.ToInt32(strstarttime) And Convert.ToInt32(CaptureTime) <= Convert.ToInt32(strendtime) Then
                                    'here we have a valid code for the day of the week.  Transmit open door.
                                    ScheduleInSession = True
                                    Exit For
                                End If
                            End If
                    End Select
                Next
            End If
        End If
        Return ScheduleInSession
    End Function

    ''' <summary>
    ''' Reloads the whole alert table on each call and matches rows after trimming trailing spaces.
    ''' Each matching row starts its own background thread, so a slow mail send does not hold up the
    ''' receive callback. Only DataException is caught, and other failures propagate to the caller.
    ''' </summary>
    Public Sub EmailAlertCheckByCardholderID(ByVal CardholderID As String, ByVal CardID As String, ByVal Location As String)
        Try
            Dim EmailDataSet As New DataSet
            EmailDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture
            EmailDataSet = remote.RetrieveCustomDataset("SELECT * FROM EmailAlertsCardholders", "EmailAlertsCardholders")
            For Alert As Integer = 0 To EmailDataSet.Tables("EmailAlertsCardholders").Rows.Count - 1
                If EmailDataSet.Tables("EmailAlertsCardholders").Rows(Alert).Item("CardholderID").ToString.TrimEnd = CardholderID.TrimEnd Then
                    Dim emailaddress As String = EmailDataSet.Tables("EmailAlertsCardholders").Rows(Alert).Item("Email").ToString.Trim
                    Dim comments As String = EmailDataSet.Tables("EmailAlertsCardholders").Rows(Alert).Item("Comments").ToString.Trim
                    Dim EmailThread As New Threading.Thread(AddressOf SendEmailAlert)
                    EmailThread.IsBackground = True
                    ' The card ID "Fingerprint" gets a body worded around the cardholder instead
                    ' of a card number.
                    If CardID = "Fingerprint" Then
                        Dim subject As String = "TORRELIO Email Alert"
                        Dim body As String = "Users Finger: " + remote.LookupCardholderName(CardholderID) + " was presented at " + Location + "." + _
                        ControlChars.Cr + "Comments: " + comments
                        Dim toemailaddress As String = emailaddress.Trim
                        Dim fromemailaddress As String = remote.EmailFrom.Trim
                        ' The four fields are joined with a null character because the thread
                        ' takes a single argument. SendEmailAlert splits them back in the same
                        ' order: subject, body, to, from.
                        Dim EmailCriteria As String = subject + ControlChars.NullChar + body + ControlChars.NullChar + toemailaddress + ControlChars.NullChar + fromemailaddress
                        EmailThread.Start(EmailCriteria)
                    Else
                        Dim subject As String = "TORRELIO Email Alert"
                        Dim body As String = "Card ID " + CardID + " was used at " + Location + "." + ControlChars.Cr + "Card Holder is: " + remote.LookupCardholderNameByCardID(CardID) + _
                        ControlChars.Cr + "Comments: " + comments
                        Dim toemailaddress As String = emailaddress.Trim
                        Dim fromemailaddress As String = remote.EmailFrom.Trim
                        Dim EmailCriteria As String = subject + ControlChars.NullChar + body + ControlChars.NullChar + toemailaddress + ControlChars.NullChar + fromemailaddress
                        EmailThread.Start(EmailCriteria)
                    End If
                    ' The entry is logged as soon as the thread is started, before the mail is
                    ' actually sent.
                    remote.Log("Card Holder Email Alert Sent to: " + emailaddress, "SUCCESS", 1034, "", "", "", "", "", "", "", Location, "", "", "", "", "")
                End If
            Next
        Catch excp As DataException
        End Try
    End Sub

    ''' <summary>
    ''' Same matching and threading as the cardholder check, but keyed on card ID. All exceptions
    ''' are swallowed and no log entry is written.
    ''' </summary>
    Public Sub EmailAlertCheckByCardID(ByVal CardID As String, ByVal Location As String)
        Try
            Dim EmailDataSet As New DataSet
            EmailDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture
            EmailDataSet = remote.RetrieveCustomDataset("SELECT * FROM EmailAlertsCards", "EmailAlertsCards")
            For Alert As Integer = 0 To EmailDataSet.Tables("EmailAlertsCards").Rows.Count - 1
                If EmailDataSet.Tables("EmailAlertsCards").Rows(Alert).Item("CardID").ToString.TrimEnd = CardID.TrimEnd Then
                    Dim emailaddress As String = EmailDataSet.Tables("EmailAlertsCards").Rows(Alert).Item("Email").ToString.Trim
                    Dim comments As String = EmailDataSet.Tables("EmailAlertsCards").Rows(Alert).Item("Comments").ToString.Trim
                    Dim EmailThread As New Threading.Thread(AddressOf SendEmailAlert)
                    EmailThread.IsBackground = True
                    Dim subject As String = "TORRELIO Email Alert"
                    Dim body As String = "Card ID " + CardID + " was used at " + Location + "." + ControlChars.Cr + "Card Holder is: " + remote.LookupCardholderNameByCardID(CardID) + _
                    ControlChars.Cr + "Comments: " + comments
                    Dim toemailaddress As String = emailaddress.Trim
                    Dim fromemailaddress As String = remote.EmailFrom.Trim
                    Dim EmailCriteria As String = subject + ControlChars.NullChar + body + ControlChars.NullChar + toemailaddress + ControlChars.NullChar + fromemailaddress
                    EmailThread.Start(EmailCriteria)
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Thread entry point for the alert methods. It expects exactly four null-separated fields, in
    ''' the order they were joined.
    ''' </summary>
    Public Sub SendEmailAlert(ByVal EmailObject As Object)
        Dim EmailString As String() = Convert.ToString(EmailObject).Split(ControlChars.NullChar)
        remote.SendEmail(EmailString(0), EmailString(1), EmailString(2), EmailString(3), "")
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose so later calls, for example from ConnectCallback and then the
    ''' teardown tick, do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Closing the socket ends the receive chain, and disposing the timers stops both the tick
        ' loop and the keep-alive loop.
        If Not Me.disposedValue Then
            client.Close()
            TransmitTimer.Dispose()
            KeepAliveReviewTimer.Dispose()
            KeepAliveUpdateTimer.Dispose()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
