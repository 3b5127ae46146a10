Imports System
Imports System.Net.Sockets
Imports System.Text

Public Class StateObject
    ' Client  socket.  
    Public workSocket As Socket = Nothing
    ' Size of receive buffer.  
    Public Const sizeBuffer As Integer = 4
    ' Receive buffer.  
    Public messageSizeBuffer(sizeBuffer - 1) As Byte
    Public buffer() As Byte = {}
    ' Received data string.  
    Public sb As New StringBuilder
End Class
