Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Timers

''' <summary>
''' Worker for device type 8 (two doors), in the manner of TransmissionProcessorJ: one instance per
''' connection slot, a 100 ms queue timer, a 30 s "V" keep-alive and a 120 s review. Every command
''' is ASCII text ending in CR; every reply is one CR-terminated line. Sub-queue command types:
''' "Y" connect, "Z" disconnect, 200 write only, 201 write and log the reply as POST, 203/210/211
''' write and log the message when the reply contains the verify string (210 door 0, 211 door 1),
''' 207 log only.
''' </summary>
Public Class TransmissionProcessor8000
    Implements IDisposable

    Private OKToTerminate As Boolean
    ''' <summary>
    ''' Both keep-alive timers are one-shot and are restarted in their handlers' Finally blocks, so
    ''' each new period starts only after the previous handler has returned.
    ''' </summary>
    Private KeepAliveUpdateTimer As Timer
    Private KeepAliveReviewTimer As Timer
    ''' <summary>
    ''' Set by any received data and cleared by each review.
    ''' </summary>
    Private KeepAlive As Boolean

    ''' <summary>
    ''' Created by Connect when a "Y" item is handled; Send and the keep-alive write only while it
    ''' is connected, so items handled before a "Y" are not sent.
    ''' </summary>
    Dim client As Socket
    Dim TransmitTimer As Timer
    ''' <summary>
    ''' The slot index shared with ConnectionThreadTable, ConnectionState, SubQueueHigh and
    ''' SubQueueLow.
    ''' </summary>
    Private ConnectionNumber As Integer
    Private deviceIP As String
    Private devicePort As Integer
    Private deviceID As String
    Private channeldescriptor As String

    ''' <summary>
    ''' One entry per command still waiting for its reply line, in sending order: the sub-queue
    ''' item, or Nothing for a keep-alive whose reply is not logged.
    ''' </summary>
    Private ReadOnly PendingReplies As Queue = Queue.Synchronized(New Queue)
    Private ReadOnly remote As New DataAccess
    ''' <summary>
    ''' Received text not yet ended by a CR, so a line split across two receives is carried over and
    ''' completed by the next one.
    ''' </summary>
    Private PreviousPackets As String = ""

    ''' <summary>
    ''' In VB, buffer(BufferSize) has 257 bytes, but every BeginReceive asks for at most BufferSize
    ''' (256).
    ''' </summary>
    Public Class StateObject
        ' Client socket.
        Public workSocket As Socket
        ' Size of receive buffer.
        Public Const BufferSize As Integer = 256
        ' Receive buffer.
        Public buffer(BufferSize) As Byte
    End Class 'StateObject

    ''' <summary>
    ''' The slot must already hold the device ID, because the IP and port are looked up from it; if
    ''' the port text does not convert to an integer, this throws before any timer is created.
    ''' </summary>
    Public Sub TransmitThreadStart(ByVal WorkingConnNumber As Object)
        ConnectionNumber = Convert.ToInt32(WorkingConnNumber)
        deviceID = ConnectionThreadTable(ConnectionNumber)
        deviceIP = remote.LookupIPByDeviceID(deviceID)
        devicePort = Convert.ToInt32(remote.LookupPortByDeviceID(deviceID).ToString.Trim)
        channeldescriptor = deviceIP & ":" & devicePort.ToString
        TransmitTimer = New Timer(100)
        AddHandler TransmitTimer.Elapsed, AddressOf SubQueueProcessor
        TransmitTimer.AutoReset = False
        TransmitTimer.Enabled = True
        KeepAliveUpdateTimer = New Timer(30000)
        AddHandler KeepAliveUpdateTimer.Elapsed, AddressOf KeepAliveMessageTransmit
        KeepAliveUpdateTimer.AutoReset = False
        KeepAliveUpdateTimer.Enabled = True
        KeepAliveReviewTimer = New Timer(120000)
        AddHandler KeepAliveReviewTimer.Elapsed, AddressOf KeepAliveMessageReview
        KeepAliveReviewTimer.AutoReset = False
        KeepAliveReviewTimer.Enabled = True

        GC.KeepAlive(TransmitTimer)
        GC.KeepAlive(KeepAliveUpdateTimer)
        GC.KeepAlive(KeepAliveReviewTimer)
    End Sub

    ''' <summary>
    ''' Runs every 30 s while connected. A Nothing entry is queued first, so the "V" reply consumes
    ''' one PendingReplies entry without logging and the later replies stay matched to their
    ''' commands.
    ''' </summary>
    Private Sub KeepAliveMessageTransmit(source As Object, e As ElapsedEventArgs)
        Try
            If Not client Is Nothing AndAlso client.Connected Then
                PendingReplies.Enqueue(Nothing)
                Send("V")
            End If
        Catch ex As Exception
        Finally
            KeepAliveUpdateTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Any data received during the 120 s window sets KeepAlive. A review that finds it still clear
    ''' logs code 659 and terminates, which also ends a worker that never connected within its first
    ''' 120 s.
    ''' </summary>
    Private Sub KeepAliveMessageReview(source As Object, e As ElapsedEventArgs)
        Try
            If KeepAlive = True Then
                KeepAlive = False
            Else
                remote.Log("8000 keep alive failed to return.", "FAIL", 659, "", "", "", "", "", "", "", deviceIP, "", deviceIP, "", "", "")
                Terminate()
            End If
        Catch ex As Exception
        Finally
            KeepAliveReviewTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Each 100 ms tick handles at most one queued item, high before low.
    ''' </summary>
    Private Sub SubQueueProcessor(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Try
            ' At most one item per 100 ms tick, high before low, so a full high queue delays every
            ' low item.
            If SubQueueHigh(ConnectionNumber).Count > 0 Then
                ProcessHardwareCommand(SubQueueHigh(ConnectionNumber).Dequeue)
            ElseIf SubQueueLow(ConnectionNumber).Count > 0 Then
                ProcessHardwareCommand(SubQueueLow(ConnectionNumber).Dequeue)
            End If
            ' This is checked after the item, so a "Z" item, or a failure inside it, ends the
            ' worker on the same tick.
            If OKToTerminate = True Then
                remote.Log("Connection process terminated.", "FAIL", 998, "", "", "", "", "", "", "", channeldescriptor, "", channeldescriptor, "", "", "")
                SubQueueHigh(ConnectionNumber).Clear()
                SubQueueLow(ConnectionNumber).Clear()
                ' Returning without TransmitTimer.Start means no further ticks happen for this
                ' worker.
                Dispose(True)
                Exit Sub
            End If
            TransmitTimer.Start()
        Catch obdex As ObjectDisposedException
            Terminate()
            Dispose(True)
        End Try
    End Sub

    ''' <summary>
    ''' Item layout: index 2 is the device command, 3 the log type, 5 the command type, 7 the
    ''' message, 8 the location and 9 the verify string read by ProcessReply.
    ''' </summary>
    Private Sub ProcessHardwareCommand(ByVal SubQueueItem As String())
        Dim CommandStartTime As DateTime = DateTime.Now
        Dim Message As String = SubQueueItem(7)
        ' A null type becomes "", which matches no case, so the item is only timed.
        Dim CommandType As String = If(SubQueueItem(5), "")
        Dim LogType As String = SubQueueItem(3)
        Dim Location As String = SubQueueItem(8)
        Dim deviceCommand As String = SubQueueItem(2)

        Select Case CommandType
            Case "Z"
                Terminate()
            Case "Y"
                Connect()
            Case "200"
                Send(deviceCommand)
            ' The item is enqueued before Send so that the PendingReplies order matches the order
            ' of commands on the wire, even if a reply arrives at once.
            Case "201", "203", "210", "211"
                PendingReplies.Enqueue(SubQueueItem)
                Send(deviceCommand)
            Case "207"
                If String.IsNullOrEmpty(Location) Then Location = deviceIP
                remote.Log(Message, LogType, 0, "", "", "", "", "", "", "", "", "", Location, "", "", "")
        End Select
        ' The duration covers only the local send or log, not the device's reply, which arrives
        ' later in ReceiveCallback. It is skipped after Terminate so the "NA" set there is kept.
        Try
            Dim Duration As Integer = CInt(DateTime.Now.Subtract(CommandStartTime).TotalMilliseconds)
            If Not OKToTerminate Then remote.SetDeviceReturnTime(deviceID, Duration.ToString & " ms.")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The reply line to the oldest command still waiting.
    ''' </summary>
    Private Sub ProcessReply(ByVal line As String)
        ' A line that arrives with nothing pending is dropped.
        If PendingReplies.Count = 0 Then Exit Sub
        Dim item As String() = CType(PendingReplies.Dequeue(), String())
        If item Is Nothing Then Exit Sub
        Select Case item(5)
            Case "201"
                remote.Log(line.Trim, "POST", 0, "", "", "", "", "", "", "", "", "", deviceIP, "", "", "")
            Case Else
                ' Type 203 logs under the item's location, while 210 and 211 log under the stored
                ' name of door 0 or door 1.
                Dim DoorName As String = item(8)
                If item(5) = "210" Then DoorName = remote.RetrieveDoorName(deviceID, 0)
                If item(5) = "211" Then DoorName = remote.RetrieveDoorName(deviceID, 1)
                ' A null verify string becomes "", which every line contains. Example: with verify
                ' "OK", the reply "OK 1" logs the item's message, while "ERR" logs a FAIL naming
                ' the command.
                If line.Contains(If(item(9), "")) Then
                    remote.Log(item(7), item(3), 0, "", "", "", "", "", "", "", DoorName, "", DoorName, "", "", "")
                Else
                    remote.Log("Command not confirmed by the device: " & item(2), "FAIL", 0, "", "", "", "", "", "", "", DoorName, "", DoorName, "", "", "")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The connect call blocks. Receiving is armed before ConnectionState is set, so a failure in
    ''' either step goes to the Catch block and Terminate.
    ''' </summary>
    Private Sub Connect()
        Try
            client = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            client.LingerState.Enabled = False
            client.Connect(New IPEndPoint(IPAddress.Parse(deviceIP), devicePort))
            Dim state As New StateObject
            state.workSocket = client
            client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
            ConnectionState(ConnectionNumber) = True
            remote.Log("Connection established.", "SUCCESS", 999, "", "", "", "", "", "", "", channeldescriptor, "", channeldescriptor, "", "", "")
        Catch ex As Exception
            remote.Log("Unable to connect to end point.", "FAIL", 663, "", "", "", "", "", "", "", channeldescriptor, "", "", "", "", "")
            Terminate()
        End Try
    End Sub

    Private Sub Send(ByVal data As String)
        Try
            ' A CR is appended to each command. ASCII encoding turns any non-ASCII character into
            ' '?'.
            Dim byteData As Byte() = Encoding.ASCII.GetBytes(data + ControlChars.Cr)
            If Not client Is Nothing AndAlso client.Connected Then
                client.Send(byteData)
            End If
        Catch ex As Exception
            Terminate()
        End Try
    End Sub

    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim client As Socket = state.workSocket
        Dim bytesRead As Integer = 0
        Try
            bytesRead = client.EndReceive(ar)
            ' Zero bytes means the device closed the connection.
            If bytesRead = 0 Then
                Terminate()
                Exit Sub
            End If
            KeepAlive = True
            PreviousPackets += Encoding.ASCII.GetString(state.buffer, 0, bytesRead)
            ' Each CR ends one line. Example: "OK\rV" is handled as "OK", and "V" waits in
            ' PreviousPackets until a later CR arrives.
            While PreviousPackets.IndexOf(ControlChars.Cr) <> -1
                Dim line As String = PreviousPackets.Substring(0, PreviousPackets.IndexOf(ControlChars.Cr))
                PreviousPackets = PreviousPackets.Substring(PreviousPackets.IndexOf(ControlChars.Cr) + 1)
                ' Blank lines, such as a lone LF left from a CR LF pair, are skipped without
                ' consuming a pending entry.
                If line.Trim <> "" Then ProcessReply(line)
            End While
            ' The receive is re-armed only after the buffer has been parsed, so callbacks for this
            ' socket never overlap.
            client.BeginReceive(state.buffer, 0, StateObject.BufferSize, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
        Catch ex As Exception
            Terminate()
        End Try
    End Sub

    ''' <summary>
    ''' Frees the slot and closes the socket; the next queue tick disposes the timers.
    ''' </summary>
    Private Sub Terminate()
        ' Freeing the slot lets ReconnectDevicesService, which looks for the device ID in
        ' ConnectionThreadTable, queue a new "102" start.
        OKToTerminate = True
        ConnectionThreadTable(ConnectionNumber) = "NULL"
        ConnectionState(ConnectionNumber) = False
        remote.SetDeviceReturnTime(deviceID, "NA")
        ' Closing the socket can complete the pending receive with an exception whose handler
        ' calls Terminate again, and these steps then simply repeat.
        If Not client Is Nothing Then client.Close()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ''' <summary>
    ''' disposedValue makes a second call, such as from the ObjectDisposedException path, a no-op.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If Not client Is Nothing Then client.Close()
            TransmitTimer.Dispose()
            KeepAliveReviewTimer.Dispose()
            KeepAliveUpdateTimer.Dispose()
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
