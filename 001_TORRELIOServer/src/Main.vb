' Runs the service's start and stop sequence and provides Queue, the entry point that posts
' commands for ComProcessor. OnStart waits for the database, checks it, starts the socket listener
' and rejects a database whose version does not start with "7.0". It then resets all 32001
' connection slots to "NULL", posts start commands, creates the per-slot and main events, arms
' three one-shot timers and starts the command processor thread last. Because of that order, the
' start commands posted earlier wait in the global queues and are handled on the processor's first
' drain. OnStop posts a stop for each occupied slot and clears the door statuses.
Imports System.Threading
Imports System.Timers
Imports System.Data
Imports System.ServiceProcess

Public Class Main
    Inherits System.ServiceProcess.ServiceBase

    Private ComProcessorThread As Thread
    ''' <summary>
    ''' Runs AsynchronousSocketListener.StartListening; OnStop aborts it first.
    ''' </summary>
    Private TCPIPServerThread As Thread

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Add initialization code after the call to InitializeComponent.
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim p_DataAccess As New DataAccess

        Dim i As Integer = 0
        Dim Found As Boolean = False
        ' Polls up to 5000 times with a 100 ms sleep, so the service waits roughly 500 seconds
        ' plus query time before giving up.
        While (i < 5000)
            If Not [Global].IsDatabasePresent() Then
                System.Threading.Thread.Sleep(100)
                i += 1

            Else
                Found = True
                Exit While
            End If
        End While
        If Not Found Then
            ' The event source is registered on the first failure so the entry can be written to
            ' the Application log. The service then stops itself.
            If Not EventLog.SourceExists("ObdeTro") Then EventLog.CreateEventSource("ObdeTro", "Application")
            Me.EventLog.Source = "ObdeTro"
            Me.EventLog.WriteEntry("The ObdeTro could not reach the SQL Server Database.", EventLogEntryType.Error)
            Me.Stop()
            Exit Sub
        End If

        Dim DatabaseChecker As New DatabaseChecker
        DatabaseChecker.DatabaseIntegrityCheck()

        ' The listener starts before the version check, so it is already running if the check
        ' below stops the service.
        TCPIPServerThread = New Thread(AddressOf AsynchronousSocketListener.StartListening)
        TCPIPServerThread.Start()

        ' Only a trimmed version text starting with "7.0" is accepted; for example, "7.0.2" passes
        ' and "6.9" fails. A failure is logged both to the database and to the event log.
        If Not p_DataAccess.DatabaseVersion.Trim.StartsWith("7.0") Then
            p_DataAccess.Log("The ObdeTro could not be started because database version is incorrect.", "FAIL", 9400, "", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not EventLog.SourceExists("ObdeTro") Then
                EventLog.CreateEventSource("ObdeTro", "Application")
            End If
            Me.EventLog.Source = "ObdeTro"
            Me.EventLog.WriteEntry("The ObdeTro could not be started because the database version is incorrect.", EventLogEntryType.Error)
            Me.Stop()
            Exit Sub
        End If

        p_DataAccess.ClearAllDeviceTimeReturns()

        [Global].TimeOfLastChangeInDatabase = p_DataAccess.LookupDatabaseLastChange

        ' Every slot must hold "NULL" before any start command is processed, because
        ' FindNextAvailableConnection looks for that exact string.
        For y As Integer = 0 To 32000
            [Global].ConnectionThreadTable(y) = "NULL"
        Next
        ' Types 100, 150 and 160 are posted at high priority first. StartupAllConnections then
        ' posts every enabled device at low priority, which also covers enabled devices of other
        ' types.
        StartAsyncronousDevices()

        StartupAllConnections()

        ' These events are created after the start commands are posted but before the processor
        ' thread runs, so ProcessCommand finds them in place.
        For y As Integer = 0 To 32000
            [Global].SubQueueEvent(y) = New AutoResetEvent(False)
        Next

        ' If MainQueueEvent was not assigned before this line, the earlier Queue calls throw on
        ' Set. Queue swallows that NullReferenceException after the item is already enqueued, and
        ' the processor's first drain picks the item up.
        [Global].MainQueueEvent = New AutoResetEvent(False)

        Dim OneMinuteProcess As New OneMinuteProcessess
        ' With AutoReset False, each of these timers raises Elapsed only once; any repeat depends
        ' on the handler enabling it again.
        [Global].SixtySecond = New Timers.Timer(60000)
        AddHandler [Global].SixtySecond.Elapsed, AddressOf OneMinuteProcess.EverySixtySeconds
        [Global].SixtySecond.AutoReset = False
        [Global].SixtySecond.Enabled = True

        'Get the DATABASE SCAN INTERVAL
        [Global].DatabaseScanInterval = 5000
        If [Global].DatabaseScanInterval <> 0 Then
            Dim DatabaseMonitor As New DatabaseCommandMonitor
            [Global].SQLDBCommandProcessorTimer = New System.Timers.Timer([Global].DatabaseScanInterval)
            AddHandler [Global].SQLDBCommandProcessorTimer.Elapsed, AddressOf DatabaseMonitor.DatabaseCommandProcessor
            [Global].SQLDBCommandProcessorTimer.AutoReset = False
            [Global].SQLDBCommandProcessorTimer.Enabled = True
        End If

        Dim ReconnectDevicesService As New ReconnectDevicesService
        [Global].ReconnectTimer = New System.Timers.Timer([Global].ReconnectInterval)
        AddHandler [Global].ReconnectTimer.Elapsed, AddressOf ReconnectDevicesService.ReconnectDevices
        [Global].ReconnectTimer.AutoReset = False
        [Global].ReconnectTimer.Enabled = True

        ' Started last and as a background thread, so it does not keep the process alive.
        Dim ComProcessor As New ComProcessor
        ComProcessorThread = New Thread(AddressOf ComProcessor.CommandQueueProcessor) With {
            .IsBackground = True
        }
        ComProcessorThread.Start()

        p_DataAccess.Log("The ObdeTro has been started.", "MESSAGE", 9500, "", "", "", "", "", "", "", System.Environment.MachineName, "", "", "", "", "")


    End Sub

    ''' <summary>
    ''' Stop commands are only posted here, and ComProcessor handles them on its own thread. The
    ''' door updates below therefore do not wait for the devices to receive "Z".
    ''' </summary>
    Protected Overrides Sub OnStop()
        TCPIPServerThread.Abort()
        Dim p_DataAccess As New DataAccess
        For y As Integer = 0 To 32000
            If [Global].ConnectionThreadTable(y) <> "NULL" Then Queue("103", [Global].ConnectionThreadTable(y), "", "", "HIGH")
        Next
        ' The bare Catch covers the whole loop, so a DoorID that does not convert to Int32 ends
        ' the updates for the remaining doors.
        Try
            Dim doorsDataSet As DataSet = p_DataAccess.RetrieveCustomDataset("SELECT DoorID, DeviceID FROM Doors", "Doors")
            Dim DoorCount = doorsDataSet.Tables("Doors").Rows.Count - 1
            For m As Integer = 0 To DoorCount
                Dim tmpDoorID As String = doorsDataSet.Tables("Doors").Rows(m).Item("DoorID").ToString.Trim
                p_DataAccess.UpdateDPSStatus(Convert.ToInt32(tmpDoorID), "")
                p_DataAccess.UpdateDoorStatus(Convert.ToInt32(tmpDoorID), "")
            Next
        Catch
        End Try
        p_DataAccess.ClearAllDeviceTimeReturns()
        p_DataAccess.Log("The ObdeTro has been stopped.", "MESSAGE", 9600, "", "", "", "", "", "", "", "", "", "", "", "", "")

    End Sub

    ''' <summary>
    ''' Queries one device type at a time and posts "102" at high priority for each device, in the
    ''' order 100, 150, 160. An empty result gives DeviceCount -1 and skips that loop.
    ''' </summary>
    Private Sub StartAsyncronousDevices()
        Dim p_DataAccess As New DataAccess

        Dim devicesDataSet As DataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID, DeviceType FROM Devices WHERE DeviceType = '100'", "Devices")
        Dim DeviceCount = devicesDataSet.Tables("Devices").Rows.Count - 1
        For m As Integer = 0 To DeviceCount
            Queue("102", devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim, "", "", "HIGH")
        Next

        devicesDataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID, DeviceType FROM Devices WHERE DeviceType = '150'", "Devices")
        DeviceCount = devicesDataSet.Tables("Devices").Rows.Count - 1
        For m As Integer = 0 To DeviceCount
            Queue("102", devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim, "", "", "HIGH")
        Next

        devicesDataSet = p_DataAccess.RetrieveCustomDataset("SELECT DeviceID, DeviceType FROM Devices WHERE DeviceType = '160'", "Devices")
        DeviceCount = devicesDataSet.Tables("Devices").Rows.Count - 1
        For m As Integer = 0 To DeviceCount
            Queue("102", devicesDataSet.Tables("Devices").Rows(m).Item("DeviceID").ToString.Trim, "", "", "HIGH")
        Next
    End Sub

    ''' <summary>
    ''' A failure while reading the Devices table or a row's DeviceID is caught by the outer Catch
    ''' and ends the whole loop.
    ''' </summary>
    Public Sub StartupAllConnections()
        Dim p_DataAccess As New DataAccess
        Dim DevicesDataset As DataSet = p_DataAccess.RetrieveDevicesDataset
        Try
            Dim DeviceID As String
            Dim i As Integer = 0
            Dim upperbound As Integer = DevicesDataset.Tables("Devices").Rows.Count - 1
            While i <= upperbound
                DeviceID = Convert.ToString(DevicesDataset.Tables("Devices").Rows(i).Item("DeviceID")).Trim
                ' All enabled devices are queued again at low priority. Duplicates of the high
                ' starts are ignored by the processor. A null Enabled value throws here and
                ' skips only that row.
                Try
                    If Convert.ToBoolean(DevicesDataset.Tables("Devices").Rows(i).Item("Enabled")) Then Queue("102", DeviceID, "", "", "LOW")
                Catch
                End Try
                i += 1
            End While

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds the 11-element array that ComProcessor reads: 0 cmd, 1 device ID, 2 device command, 3
    ''' log type, 4 priority, 5 command type, 7 message, 8 location, 9 verification string, with
    ''' index 6 set to "1". Only the exact string "HIGH" goes to the high queue. Example:
    ''' Queue("103", id, "", "", "HIGH") lands in HighPriorityQueue with empty optional fields.
    ''' </summary>
    Friend Shared Sub Queue(ByVal cmd As String, ByVal deviceId As String, ByVal deviceCommand As String, ByVal logType As String, ByVal priority As String, Optional ByVal deviceCommandType As String = "", Optional message As String = "", Optional location As String = "", Optional verifyStr As String = "")

        Try
            Dim queueContent(10) As String
            queueContent(0) = cmd
            queueContent(1) = deviceId
            queueContent(2) = deviceCommand
            queueContent(3) = logType
            queueContent(4) = priority
            queueContent(5) = deviceCommandType
            queueContent(7) = message
            queueContent(8) = location
            queueContent(9) = verifyStr
            queueContent(6) = "1"

            If priority = "HIGH" Then
                [Global].HighPriorityQueue.Enqueue(queueContent)
            Else
                [Global].LowPriorityQueue.Enqueue(queueContent)
            End If

            ' The event is set after the enqueue, so a wake finds the item already in the queue.
            [Global].MainQueueEvent.Set()

        Catch ex1 As NullReferenceException
        End Try

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ServiceName = "ObdeTro"
    End Sub

    Private components As System.ComponentModel.IContainer

End Class
