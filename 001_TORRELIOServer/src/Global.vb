Imports System.Data.SqlClient
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Shared state of the service. A slot index is the same in ConnectionThreadTable,
''' ConnectionState, SubQueueHigh, SubQueueLow and SubQueueEvent; "NULL" marks a free slot.
''' </summary>
Public Module [Global]

    Public ConnectionThreadTable(32000) As String
    Public ConnectionState(32000) As Boolean
    Public SubQueueHigh(32000) As Queue
    Public SubQueueLow(32000) As Queue
    Public SubQueueEvent(32000) As AutoResetEvent

    ' Filled by the listener, the timers and the command monitor, drained by the command processor.
    Public HighPriorityQueue As Queue = Queue.Synchronized(New Queue)
    Public LowPriorityQueue As Queue = Queue.Synchronized(New Queue)
    Public MainQueueEvent As AutoResetEvent

    Public SixtySecond As System.Timers.Timer
    Public SQLDBCommandProcessorTimer As System.Timers.Timer
    Public ReconnectTimer As System.Timers.Timer

    Public DatabaseScanInterval As Integer = 5000
    Public ReconnectInterval As Double = 60000
    Public ConnectionReadTimeout As Integer = 15000
    Public ConnectionWriteTimeout As Integer = 15000

    ' Client command port, the same default number as the client's.
    Public CommandPort As Integer = 7700

    ' DatabaseParameters 'DatabaseLastChange' as it was when the devices were last synced.
    Public TimeOfLastChangeInDatabase As String = ""

    Public Function IsDatabasePresent() As Boolean
        Try
            Using sqlConnection1 As New SqlConnection(LoadConnectionString())
                sqlConnection1.Open()
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The connection string ServerManager writes to HKLM\SOFTWARE\HMSSERVER; "" when none is set.
    ''' </summary>
    Public Function LoadConnectionString() As String
        ' Mono's file-backed registry is not safe for the workers' concurrent reads.
        SyncLock RegistryLock
            Try
                Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\HMSSERVER")
                    If regKey Is Nothing Then Return ""
                    Return Convert.ToString(regKey.GetValue("ConnectionString", ""))
                End Using
            Catch
                Return ""
            End Try
        End SyncLock
    End Function
    Private ReadOnly RegistryLock As New Object

End Module
