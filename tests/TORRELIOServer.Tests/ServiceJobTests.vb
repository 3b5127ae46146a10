Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports TORRELIOServer

''' <summary>
''' One test per job of the service, each against a database made as the installer makes it.
''' </summary>
<Collection("Service")>
Public Class ServiceJobTests
    ''' <summary>
    ''' Every test in the Service collection shares this one fixture and its in-process server, and
    ''' each Db.Create call makes a fresh database and writes its connection string to the registry,
    ''' so a test sees only the rows it added.
    ''' </summary>
    Private ReadOnly Db As ServiceDatabase

    ''' <summary>
    ''' xUnit builds a new instance for every test, so these resets run before each one. The queues
    ''' and the event are shared static state that an earlier test or a halted service may have left
    ''' behind, and each test gets its own command port.
    ''' </summary>
    Public Sub New(db As ServiceDatabase)
        Me.Db = db
        [Global].HighPriorityQueue.Clear()
        [Global].LowPriorityQueue.Clear()
        [Global].MainQueueEvent = New AutoResetEvent(False)
        [Global].CommandPort = FreePort()
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the OS pick an unused port. The listener stops right away, so the
    ''' port is only likely to stay free until the service binds it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' Scalar returns the count as text, so any value other than "0" means at least one History row
    ''' has exactly this message.
    ''' </summary>
    Private Shared Function Logged(message As String) As Boolean
        Return ServiceDatabase.Scalar("SELECT COUNT(*) FROM History WHERE Message = '" & message & "'") <> "0"
    End Function

    ''' <summary>
    ''' Adds a network, a device and its doors 0 and 1 (delay 5); returns the device ID.
    ''' </summary>
    Private Shared Function AddDevice(type As String, enabled As Integer) As String
        ' Each row is read back with MAX(...) to get the identity it was just given. This works
        ' because the collection disables parallel runs, so no other writer adds rows in between.
        Dim cs As String = LoadConnectionString()
        ServiceDatabase.Execute(cs, "INSERT INTO Networks (Name, Type, IP, Port) VALUES ('n', '1', '127.0.0.1', '1')")
        Dim net As String = ServiceDatabase.Scalar("SELECT MAX(NetworkID) FROM Networks")
        ' Execute names its parameters by position, @p then @v, so type fills DeviceType and net
        ' fills NetworkID. enabled is put into the SQL text as a number, so AddDevice("150", 0)
        ' stores Enabled = 0.
        ServiceDatabase.Execute(cs, "INSERT INTO Devices (DeviceName, DeviceType, NetworkID, Enabled) VALUES ('d', @p, @v, " & enabled & ")", type, net)
        Dim id As String = ServiceDatabase.Scalar("SELECT MAX(DeviceID) FROM Devices")
        For Each n As String In {"0", "1"}
            ' Both doors start with DPSStatus '1', which the stop test then expects to be cleared.
            ' DoorName is built in SQL as Door0 and Door1.
            ServiceDatabase.Execute(cs, "INSERT INTO Doors (DoorName, DoorNumber, UnlockDelay, DeviceID, DPSStatus, MediaType) VALUES ('Door' + @p, @p, '5', @v, '1', 'CARD')", n, CInt(id))
        Next
        Return id
    End Function

    ''' <summary>
    ''' Each queued String() is cut to its first six fields and joined by commas, in queue order, so
    ''' assertions read like "102,5,,,LOW,".
    ''' </summary>
    Private Shared Function Items(q As Queue) As String()
        Return q.ToArray().Select(Function(o) String.Join(",", CType(o, String()).Take(6))).ToArray()
    End Function

    <Fact>
    Public Sub StartChecksDatabaseAndStartsService()
        ' The database starts at version 6.2.0. The assertions below expect start-up to raise it
        ' to 7.0, add the Data14 and ClientStatus parameters, empty CommandQueue and log both
        ' messages.
        Db.Create()
        ' Under a comma-decimal culture the version "6.2" still reads as 6.2.
        Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim service As New TestService
        service.Start()
        Try
            Assert.Equal("7.0", ServiceDatabase.Scalar("SELECT Value FROM DatabaseParameters WHERE Parameter = 'Version'"))
            Assert.Equal("Data 14", ServiceDatabase.Scalar("SELECT Value FROM DatabaseParameters WHERE Parameter = 'Data14'"))
            Assert.Equal("Ready.", ServiceDatabase.Scalar("SELECT Value FROM DatabaseParameters WHERE Parameter = 'ClientStatus'"))
            Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM CommandQueue"))
            Assert.True(Logged("Database integrity check complete."))
            Assert.True(Logged("The ObdeTro has been started."))
        Finally
            ' Halt runs even if an assertion fails, so no timer keeps running into the next test's
            ' database. The culture is restored after it.
            service.Halt()
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub StopLogsAndClearsDoorStatus()
        Db.Create()
        AddDevice("0", 1)
        Dim service As New TestService
        service.Start()
        service.Halt()
        Assert.True(Logged("The ObdeTro has been stopped."))
        ' AddDevice set DPSStatus '1' on both doors, so a count of zero shows that stopping
        ' cleared every one of them.
        Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM Doors WHERE DPSStatus = '1'"))
    End Sub

    <Fact>
    Public Sub CommandMonitorActsOnQueuedRowsAndRemovesThem()
        ' The freshly created database has no CommandQueue table, so it is made here with the
        ' identity key and the two columns the rows below fill.
        ServiceDatabase.Execute(Db.Create(), "CREATE TABLE CommandQueue (TransactionID INT IDENTITY(1,1) CONSTRAINT PK_Command PRIMARY KEY, Command varchar(10), Parameter1 varchar(255))")
        Dim device As String = AddDevice("8", 1)
        Dim door As String = ServiceDatabase.Scalar("SELECT MIN(DoorID) FROM Doors")
        Dim cs As String = LoadConnectionString()
        ServiceDatabase.Execute(cs, "INSERT INTO CommandQueue (Command, Parameter1) VALUES ('RTE', @p)", door)
        ServiceDatabase.Execute(cs, "INSERT INTO CommandQueue (Command) VALUES ('FSYNC')")
        ServiceDatabase.Execute(cs, "INSERT INTO CommandQueue (Command, Parameter1) VALUES ('PART', 'Cards')")
        [Global].HighPriorityQueue.Clear()
        [Global].LowPriorityQueue.Clear()
        ' A new timer is set because the monitor uses the global one. It is stopped after the
        ' single call, so no timed run follows.
        [Global].SQLDBCommandProcessorTimer = New Timers.Timer(60000)
        ' The monitor type is reached by reflection and late binding. Its handler is called once
        ' directly, with a null sender and null args, in place of a timer tick.
        Dim monitor As Object = Activator.CreateInstance(GetType(Main).Assembly.GetType("TORRELIOServer.DatabaseCommandMonitor"))
        monitor.DatabaseCommandProcessor(Nothing, Nothing)
        [Global].SQLDBCommandProcessorTimer.Stop()
        Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM CommandQueue"))
        ' The three queued rows are expected to become four HIGH items, in this order, and one LOW
        ' item (135). The device ID appears only in the 102 and 104 items.
        Assert.Equal({"102," & device & ",,,HIGH,", "104," & device & ",!05,,HIGH,200", "104," & device & ",,SUCCESS,HIGH,207", "109,, ,,HIGH,"}, Items([Global].HighPriorityQueue))
        Assert.Equal({"135,,,,LOW,"}, Items([Global].LowPriorityQueue))
    End Sub

    <Fact>
    Public Sub OneMinuteProcessSyncsAndPurgesWhenDue()
        Dim cs As String = Db.Create()
        ' SyncInterval 5 and PurgeInterval 30 are set, and the purge keeps 30 days of history. The
        ' 40-day-old row must go and the 20-day-old row must stay.
        ServiceDatabase.Execute(cs, "UPDATE DatabaseParameters SET Value = @p WHERE Parameter = 'SyncInterval'", "5")
        ServiceDatabase.Execute(cs, "UPDATE DatabaseParameters SET Value = @p WHERE Parameter = 'PurgeInterval'", "30")
        ServiceDatabase.Execute(cs, "UPDATE DatabaseParameters SET Value = @p WHERE Parameter = 'PurgeTime'", "0000")
        ServiceDatabase.Execute(cs, "INSERT INTO History (Timestamp, Message) VALUES (@p, 'old')", Date.Now.AddDays(-40))
        ServiceDatabase.Execute(cs, "INSERT INTO History (Timestamp, Message) VALUES (@p, 'new')", Date.Now.AddDays(-20))
        ' Cleared so that a value left by an earlier test can't change this run.
        [Global].TimeOfLastChangeInDatabase = ""
        [Global].SixtySecond = New Timers.Timer(60000)
        Call New OneMinuteProcessess().EverySixtySeconds(Nothing, Nothing)
        [Global].SixtySecond.Stop()
        ' The sync falling due shows up as exactly one 109 item on the high queue.
        Assert.Equal({"109,,,,HIGH,"}, Items([Global].HighPriorityQueue))
        Assert.False(Logged("old"))
        Assert.True(Logged("new"))
    End Sub

    <Fact>
    Public Sub ReconnectQueuesEnabledDevicesWithoutWorker()
        Db.Create()
        Dim running As String = AddDevice("150", 1)
        Dim idle As String = AddDevice("150", 1)
        AddDevice("150", 0)
        ' All slots from 0 to 32000 are set to "NULL", and then slot 3 goes to the running device.
        ' Only the enabled device without a slot (idle) should be queued, and the disabled one is
        ' skipped.
        For y As Integer = 0 To 32000
            [Global].ConnectionThreadTable(y) = "NULL"
        Next
        [Global].ConnectionThreadTable(3) = running
        [Global].ReconnectTimer = New Timers.Timer(60000)
        Call New ReconnectDevicesService().ReconnectDevices(Nothing, Nothing)
        [Global].ReconnectTimer.Stop()
        Assert.Equal({"102," & idle & ",,,LOW,"}, Items([Global].LowPriorityQueue))
    End Sub

    <Fact>
    Public Sub StartupQueuesEnabledDevicesPastOneWithNoEnabledValue()
        Db.Create()
        Dim unset As String = AddDevice("150", 1)
        ' The first device's Enabled is set to NULL, so start-up is expected to queue only the
        ' second device.
        ServiceDatabase.Execute(LoadConnectionString(), "UPDATE Devices SET Enabled = NULL WHERE DeviceID = @p", CInt(unset))
        Dim enabled As String = AddDevice("150", 1)
        Call New Main().StartupAllConnections()
        Assert.Equal({"102," & enabled & ",,,LOW,"}, Items([Global].LowPriorityQueue))
    End Sub

    <Fact>
    Public Sub ListenerAnswersClientOverTheWire()
        Db.Create()
        Dim connected As String = AddDevice("150", 1)
        ' Slot 0 holds the device and is marked connected. So "133" with its ID should answer
        ' TRUE, while ID 99, which has no slot, answers FALSE.
        For y As Integer = 0 To 32000
            [Global].ConnectionThreadTable(y) = "NULL"
            [Global].ConnectionState(y) = False
        Next
        [Global].ConnectionThreadTable(0) = connected
        [Global].ConnectionState(0) = True
        Dim listener As New Thread(AddressOf AsynchronousSocketListener.StartListening)
        listener.Start()
        Try
            Dim replies As New List(Of String)
            ' The listener starts on its own thread with no ready signal. A refused connection
            ' throws SocketException and is retried up to 50 times, 100 ms apart.
            For attempt As Integer = 1 To 50
                Try
                    Using client As New TcpClient("127.0.0.1", [Global].CommandPort)
                        ' Requests are pipe-separated fields. All five go over one connection, and
                        ' each reply is read before the next request is sent.
                        For Each request As String In {"124", "131||||||||", "132||||||||", "133|" & connected, "133|99"}
                            replies.Add(Call_(client.GetStream(), request))
                        Next
                    End Using
                    Exit For
                Catch ex As SocketException
                    Thread.Sleep(100)
                End Try
            Next
            ' 124 is answered with the machine name and assembly version. 131 is answered with the
            ' current time in the en-US "G" format, which must be within five seconds of now.
            Assert.Equal(Environment.MachineName & ":" & GetType(Main).Assembly.GetName().Version.ToString, replies(0))
            Assert.True(Math.Abs((DateTime.ParseExact(replies(1), "G", New Globalization.CultureInfo("en-US")) - Date.Now).TotalSeconds) < 5)
            Assert.Equal({"TRUE", "TRUE", "FALSE"}, replies.Skip(2).ToArray())
        Finally
            listener.Abort()
        End Try
    End Sub

    ''' <summary>
    ''' Each message is framed as a 4-byte length in the machine's byte order followed by the UTF-8
    ''' bytes, and replies use the same framing. For example, "124" is sent as 03 00 00 00 and then
    ''' three bytes. The reads loop because a stream read may return fewer bytes than requested.
    ''' </summary>
    Private Shared Function Call_(stream As NetworkStream, request As String) As String
        Dim body As Byte() = Encoding.UTF8.GetBytes(request)
        stream.Write(BitConverter.GetBytes(body.Length), 0, 4)
        stream.Write(body, 0, body.Length)
        Dim size(3) As Byte
        Dim got As Integer = 0
        While got < 4
            got += stream.Read(size, got, 4 - got)
        End While
        ' The array's upper bound is the length minus one, so a length of 0 gives an empty reply.
        Dim reply(BitConverter.ToInt32(size, 0) - 1) As Byte
        got = 0
        While got < reply.Length
            got += stream.Read(reply, got, reply.Length - got)
        End While
        Return Encoding.UTF8.GetString(reply)
    End Function
End Class
