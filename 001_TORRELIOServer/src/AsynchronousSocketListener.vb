Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

''' <summary>
''' Listens for the client's commands on [Global].CommandPort. A message either way is a 4-byte
''' little-endian length followed by that many bytes of UTF-8 text; a request is
''' "code|field|field…". A connection may carry several requests until the client closes it.
''' </summary>
Public Class AsynchronousSocketListener

    ' Signalled when a connection has been accepted, so the next accept can start.
    Public Shared allDone As New ManualResetEvent(False)

    ''' <summary>
    ''' Runs on its own thread until the thread is aborted; the listening socket is closed then.
    ''' </summary>
    Public Shared Sub StartListening()
        Dim localEndPoint As New IPEndPoint(IPAddress.Any, [Global].CommandPort)
        Dim listener As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        Try
            listener.Bind(localEndPoint)
            listener.Listen(100)

            While True
                allDone.Reset()
                listener.BeginAccept(New AsyncCallback(AddressOf AcceptCallback), listener)
                allDone.WaitOne()
            End While
        Catch ex As SocketException
            Dim p_DataAccess As New DataAccess
            p_DataAccess.Log("The command listener could not be started: " & ex.Message, "FAIL", 0, "", "", "", "", "", "", "", "", "", "", "", "", "")
        Finally
            listener.Close()
        End Try
    End Sub

    Public Shared Sub AcceptCallback(ByVal ar As IAsyncResult)
        allDone.Set()
        Try
            Dim listener As Socket = CType(ar.AsyncState, Socket)
            Dim handler As Socket = listener.EndAccept(ar)
            BeginReadMessage(handler)
        Catch ex As ObjectDisposedException
            ' The listener was closed while an accept was pending.
        End Try
    End Sub

    Private Shared Sub BeginReadMessage(ByVal handler As Socket)
        Dim state As New StateObject
        state.workSocket = handler
        handler.BeginReceive(state.messageSizeBuffer, 0, StateObject.sizeBuffer, 0, New AsyncCallback(AddressOf ReadCallback), state)
    End Sub

    ''' <summary>
    ''' The first bytes of the size have arrived; the rest of the size and the body are read here,
    ''' then the reply is sent and the next request awaited. A closed or broken connection ends it.
    ''' </summary>
    Public Shared Sub ReadCallback(ByVal ar As IAsyncResult)
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim handler As Socket = state.workSocket
        Try
            Dim bytesRead As Integer = handler.EndReceive(ar)
            If bytesRead = 0 Then
                handler.Close()
                Exit Sub
            End If
            ReceiveAll(handler, state.messageSizeBuffer, bytesRead)
            state.buffer = New Byte(BitConverter.ToInt32(state.messageSizeBuffer, 0) - 1) {}
            ReceiveAll(handler, state.buffer, 0)
            state.sb.Append(Encoding.UTF8.GetString(state.buffer))

            Dim reply As Byte() = Encoding.UTF8.GetBytes(AnswerCommand(state.sb.ToString))
            handler.Send(BitConverter.GetBytes(reply.Length))
            handler.Send(reply)

            BeginReadMessage(handler)
        Catch ex As Exception
            handler.Close()
        End Try
    End Sub

    Private Shared Sub ReceiveAll(ByVal handler As Socket, ByVal buffer As Byte(), ByVal offset As Integer)
        While offset < buffer.Length
            Dim count As Integer = handler.Receive(buffer, offset, buffer.Length - offset, SocketFlags.None)
            If count = 0 Then Throw New SocketException(CInt(SocketError.ConnectionReset))
            offset += count
        End While
    End Sub

    ''' <summary>
    ''' The reply to one request. Missing trailing fields read as "".
    ''' </summary>
    Public Shared Function AnswerCommand(ByVal request As String) As String
        Dim parts As String() = request.Split("|"c)
        Dim code As String = parts(0).Trim
        Dim fields(Math.Max(parts.Length - 2, 7)) As String
        For i As Integer = 0 To fields.Length - 1
            fields(i) = If(i + 1 < parts.Length, parts(i + 1), "")
        Next

        Select Case code
            Case "102", "103", "104", "106", "109", "138"
                Main.Queue(code, fields(0), fields(1), fields(2), fields(3), fields(4), fields(5), fields(6), fields(7))
                Return ""
            Case "107"
                Return QueryDevice(fields(0), fields(1), "")
            Case "139"
                Return QueryDevice(fields(0), fields(1), fields(5))
            Case "124"
                Return Environment.MachineName & ":" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
            Case "126"
                SetAllDoors("F12", "L1", "228", "Door set to lockdown mode.")
                Return ""
            Case "127"
                SetAllDoors("F13", "L2", "227", "Door set to passage mode.")
                Return ""
            Case "128"
                SetAllDoors("F11", "L0", "229", "Door set to normal operation.")
                Return ""
            Case "130"
                Dim RebootThread As New Thread(AddressOf New RebootNetworkAdaptor().ResetNetworkAdaptor)
                RebootThread.Start(fields(0))
                Return ""
            Case "131"
                Return DateTime.Now.ToString("G", New CultureInfo("en-US"))
            Case "132"
                Dim p_DataAccess As New DataAccess
                Dim devices As DataTable = p_DataAccess.RetrieveDevicesDataset().Tables("Devices")
                For Each row As DataRow In devices.Rows
                    Dim DeviceID As String = Convert.ToString(row("DeviceID")).Trim
                    If p_DataAccess.LookupEnableStatusByDeviceID(DeviceID) AndAlso Not IsDeviceConnected(DeviceID) Then Return "FALSE"
                Next
                Return "TRUE"
            Case "133"
                Return If(IsDeviceConnected(fields(0).Trim), "TRUE", "FALSE")
        End Select

        If code.StartsWith("5") OrElse code.StartsWith("6") Then
            Try
                Return New DataAccess().AnswerDataCommand(code, fields)
            Catch ex As Exception
                Return "ERROR"
            End Try
        End If
        Return ""
    End Function

    Private Shared Function IsDeviceConnected(ByVal deviceID As String) As Boolean
        For slot As Integer = 0 To 32000
            If [Global].ConnectionThreadTable(slot) = deviceID Then Return [Global].ConnectionState(slot)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Puts every door of every enabled device into one mode, with the commands the client's door
    ''' menus send for each device type.
    ''' </summary>
    Private Shared Sub SetAllDoors(ByVal oneCommand As String, ByVal command8000 As String, ByVal commandTypeJ As String, ByVal message As String)
        Dim p_DataAccess As New DataAccess
        Dim devices As DataTable = p_DataAccess.RetrieveDevicesDataset().Tables("Devices")
        Dim allDoors As DataTable = p_DataAccess.RetrieveCustomDataset("SELECT DoorName, DoorNumber, DeviceID FROM Doors", "Doors").Tables("Doors")
        For Each row As DataRow In devices.Rows
            Dim DeviceID As String = Convert.ToString(row("DeviceID")).Trim
            If Not p_DataAccess.LookupEnableStatusByDeviceID(DeviceID) Then Continue For
            Dim doors = allDoors.Rows.Cast(Of DataRow)().Where(Function(d) Convert.ToString(d("DeviceID")).Trim = DeviceID)
            Select Case p_DataAccess.LookupDeviceTypeByDeviceID(DeviceID)
                Case "100"
                    Main.Queue("104", DeviceID, oneCommand, "SUCCESS", "HIGH", "201", "", p_DataAccess.RetrieveDoorName(DeviceID, 0), "")
                Case "110"
                    Main.Queue("104", DeviceID, "", "SUCCESS", "HIGH", commandTypeJ, "", p_DataAccess.RetrieveDoorName(DeviceID, 0), "")
                Case "150", "160"
                    For Each door As DataRow In doors
                        Main.Queue("104", DeviceID, oneCommand & Convert.ToString(door("DoorNumber")).Trim, "SUCCESS", "HIGH", "220", message, Convert.ToString(door("DoorName")).Trim, "OK")
                    Next
                Case "8"
                    For Each door As DataRow In doors
                        Select Case Convert.ToString(door("DoorNumber")).Trim
                            Case "0"
                                Main.Queue("104", DeviceID, command8000, "SUCCESS", "HIGH", "210", message, Convert.ToString(door("DoorName")).Trim, "O")
                            Case "1"
                                Main.Queue("104", DeviceID, command8000, "SUCCESS", "HIGH", "211", message, Convert.ToString(door("DoorName")).Trim, "O")
                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Asks a controller for its version ("F000") and returns its reply line, or "Error" when it
    ''' does not answer within 15 seconds. With a password the command goes in the encrypted frame
    ''' of the MelvezaOne controllers.
    ''' </summary>
    Private Shared Function QueryDevice(ByVal ip As String, ByVal port As String, ByVal password As String) As String
        Try
            Using tcpclnt As New TcpClient()
                Dim timeout As Date = Date.Now.AddSeconds(15)
                tcpclnt.EndConnect(Within(tcpclnt.BeginConnect(ip.Trim, Convert.ToInt32(port.Trim), Nothing, Nothing), timeout))
                Dim stm As NetworkStream = tcpclnt.GetStream()
                Dim response As New List(Of Byte)
                Dim oneByte(0) As Byte
                If String.IsNullOrEmpty(password) Then
                    Dim sData() As Byte = Encoding.ASCII.GetBytes("F000" & ControlChars.Cr)
                    stm.EndWrite(Within(stm.BeginWrite(sData, 0, sData.Length, Nothing, Nothing), timeout))
                    Do
                        If stm.EndRead(Within(stm.BeginRead(oneByte, 0, 1, Nothing, Nothing), timeout)) = 0 Then Exit Do
                        response.Add(oneByte(0))
                    Loop Until oneByte(0) = 13 Or Date.Now >= timeout
                    If response.Count = 0 Then Return "Error"
                    Return Encoding.ASCII.GetString(response.ToArray).Trim
                Else
                    Dim one As New TransmissionProcessorOne
                    Dim aesProvider As Aes = Aes.Create()
                    Dim Key() As Byte = Encoding.UTF8.GetBytes(password.PadRight(32, "0"c))
                    Dim block() As Byte = one.MelvezaOneEncryptionBlockWrapper(aesProvider.IV, TransmissionProcessorOne.EncryptStringToBytes_Aes("F000", Key, aesProvider.IV))
                    stm.EndWrite(Within(stm.BeginWrite(block, 0, block.Length, Nothing, Nothing), timeout))
                    Dim endFlag As Byte() = {3, 3, 3, 3, 3, 4, 4, 4, 4, 4}
                    Do
                        If stm.EndRead(Within(stm.BeginRead(oneByte, 0, 1, Nothing, Nothing), timeout)) = 0 Then Return "Error"
                        response.Add(oneByte(0))
                        ' Anything before the last start flag is discarded.
                        If response.Count >= 5 AndAlso response.Skip(response.Count - 5).All(Function(b) b = 2) Then response.Clear()
                    Loop Until (response.Count >= 10 AndAlso response.Skip(response.Count - 10).SequenceEqual(endFlag)) Or Date.Now >= timeout
                    If Date.Now >= timeout Then Return "Error"
                    response.RemoveRange(response.Count - 10, 10)
                    Return TransmissionProcessorOne.DecryptStringFromBytes_Aes(one.ExtractDataSection(response.ToArray), Key, one.ExtractIVSection(response.ToArray)).Trim
                End If
            End Using
        Catch
            Return "Error"
        End Try
    End Function

    ''' <summary>
    ''' Waits for a socket step until the deadline, else throws TimeoutException. A blocking call's own
    ''' socket timeout can't be the deadline: under Mono it starts again each time a signal (as the
    ''' garbage collector's) interrupts the call.
    ''' </summary>
    Private Shared Function Within(ByVal pending As IAsyncResult, ByVal deadline As Date) As IAsyncResult
        If Not pending.AsyncWaitHandle.WaitOne(Math.Max(0, CInt((deadline - Date.Now).TotalMilliseconds))) Then Throw New TimeoutException
        Return pending
    End Function

End Class
