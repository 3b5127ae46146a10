' Sends a reboot instruction to a device's network adaptor over raw TCP, then passes a follow-up
' command to shared priority queues. ResetNetworkAdaptor looks up the device's IP and calls
' CommandTCPIP twice, in order, on a fixed port: the first call waits for a reply and the second
' does not. It then queues a high-priority row through Queue and logs the outcome. Each
' CommandTCPIP call opens its own connection, so the two commands travel on separate sockets.
' Queue hands rows to a consumer through the [Global] queues and wakes it with MainQueueEvent.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.Sockets
Imports System.IO.StringReader
Imports System.Threading.Thread
Imports System.IO
Imports System.Math

Class RebootNetworkAdaptor
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The device ID arrives as Object and is converted with Convert.ToString. The IP lookup runs
    ''' before the Try, so a failure there is not logged by this method.
    ''' </summary>
    Public Sub ResetNetworkAdaptor(ByVal DevID As Object)
        Dim DeviceID As String = Convert.ToString(DevID)
        Dim DataAccess As New DataAccess
        Dim DevIP As String = DataAccess.LookupIPByDeviceID(DeviceID)

        Try

            ' The reply to this command is read, up to a carriage return or 10 seconds, and then
            ' discarded. REBOOT is sent only after this call returns.
            CommandTCPIP("PASS" & "11111", True, DevIP, 87)
            CommandTCPIP("REBOOT", False, DevIP, 87)

            ' The command is queued and success is logged only if both sends raised nothing.
            ' Socket, IO, argument and null-reference failures are logged as 951 instead, and any
            ' other exception type propagates.
            Queue("103", DeviceID, "", "", "HIGH", "")
            DataAccess.Log("Sent command for remote reboot of network adaptor on device: " & DevIP & ":87", "MESSAGE", 950, "", "", "", "", "", "", "", DevIP, "", DevIP, "", "", "")
        Catch stex As System.Net.Sockets.SocketException
            DataAccess.Log("Could not send reboot command to adaptor.", "FAIL", 951, "", "", "", "", "", "", "", DevIP, "", DevIP, "", "", "")
        Catch IOex As System.IO.IOException
            DataAccess.Log("Could not send reboot command to adaptor.", "FAIL", 951, "", "", "", "", "", "", "", DevIP, "", DevIP, "", "", "")
        Catch Aex As System.ArgumentException
            DataAccess.Log("Could not send reboot command to adaptor.", "FAIL", 951, "", "", "", "", "", "", "", DevIP, "", DevIP, "", "", "")
        Catch nullex As System.NullReferenceException
            DataAccess.Log("Could not send reboot command to adaptor.", "FAIL", 951, "", "", "", "", "", "", "", DevIP, "", DevIP, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when Wait is False, and otherwise the bytes read, each decoded as
    ''' one ASCII character. A connection failure in the TcpClient constructor is outside the inner
    ''' Try and reaches the caller.
    ''' </summary>
    Public Shared Function CommandTCPIP(ByVal CommandText As String, ByVal Wait As Boolean, ByVal DeviceIP As String, ByVal DevicePort As Integer) As String
        Dim myReadBuffer(1) As Byte
        Dim myCompleteMessage As New StringBuilder()

        Using tcpclnt As New TcpClient(DeviceIP, DevicePort)
            Dim stm As NetworkStream = tcpclnt.GetStream()

            Try

                Dim sData() As Byte = System.Text.Encoding.UTF8.GetBytes(CommandText)
                stm.Write(sData, 0, sData.Length)

                If Wait = False Then
                    Return ""
                End If

                ' Each single-byte Read waits at most 10 seconds; the overall 10-second limit is
                ' checked after each Read returns.
                Dim myTimeOut As Date = Date.Now.AddSeconds(10)
                stm.ReadTimeout = 10000
                Dim myStop As Char
                Do
                    ' A zero-byte Read means the peer closed the stream. The carriage return is
                    ' kept, so a reply of "OK" followed by CR returns three characters. Because
                    ' the deadline is checked only after a Read returns, the wait can run close to
                    ' 20 seconds.
                    If stm.Read(myReadBuffer, 0, 1) = 0 Then Exit Do
                    myCompleteMessage.AppendFormat("{0}", System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, 1))
                    myStop = myCompleteMessage(myCompleteMessage.Length - 1)
                Loop Until myStop = Chr(13) Or Date.Now >= myTimeOut

            ' A Read that waited its 10 seconds ends the wait: .NET reports it as TimedOut, Mono as
            ' WouldBlock.
            Catch ex As IOException When TypeOf ex.InnerException Is SocketException AndAlso {SocketError.TimedOut, SocketError.WouldBlock}.Contains(CType(ex.InnerException, SocketException).SocketErrorCode)
            End Try

            ' After a read timeout this returns whatever arrived first, which may be empty.
            Return myCompleteMessage.ToString()

        End Using
    End Function

    Private Shared Sub Queue(ByVal command As String, ByVal deviceId As String, ByVal deviceCommand As String, ByVal logType As String, ByVal priority As String, ByVal deviceCommandType As String, Optional ByVal message As String = "", Optional ByVal location As String = "", Optional ByVal verifyStr As String = "")
        ' Slot 10 is never assigned and stays Nothing, and slot 6 is always "1".
        Dim row(10) As String
        row(0) = command
        row(1) = deviceId
        row(2) = deviceCommand
        row(3) = logType
        row(4) = priority
        row(5) = deviceCommandType
        row(6) = "1"
        row(7) = message
        row(8) = location
        row(9) = verifyStr

        ' The match is exact and case-sensitive, so any other priority, including "high", goes to
        ' the low-priority queue.
        If priority.Equals("HIGH") Then
            [Global].HighPriorityQueue.Enqueue(row)
        Else
            [Global].LowPriorityQueue.Enqueue(row)
        End If

        ' Set comes after Enqueue, so a consumer that wakes finds the row already queued.
        [Global].MainQueueEvent.Set()
    End Sub

End Class
