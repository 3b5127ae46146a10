Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports ControllerStandIn
Imports Microsoft.Win32

''' <summary>
''' The service started in-process as mono-service starts it (OnStart), on a database made by the
''' installer's script in the SQL Server stand-in, with the controller stand-in for its devices.
''' Commands go over the wire to the service's command port.
''' </summary>
Public Class DeviceFixture
    Implements IDisposable

    ''' <summary>
    ''' Disposed only in Dispose, after the service has been stopped and its timers halted, so the
    ''' controllers outlive every worker that talks to them.
    ''' </summary>
    Public ReadOnly Controllers As New ControllerHost
    Public ReadOnly ConnectionString As String
    ''' <summary>
    ''' Gets a new GUID for each fixture, so two fixtures never share the SQL files kept under it;
    ''' Dispose deletes it and ignores any failure to do so.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "devicetests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Sql As SqlServerStandIn.TdsServer
    Private ReadOnly Service As New ServiceUnderTest
    ''' <summary>
    ''' Holds the registry value as it was before New overwrote it, or Nothing if there was none;
    ''' Dispose uses the Nothing case to delete the value instead of writing it back.
    ''' </summary>
    Private ReadOnly SavedConnectionString As Object
    ''' <summary>
    ''' Shared by AddDevice and AddSchedule, which both advance it, so each network, device, door
    ''' and schedule name made in this process gets a number used only once (dev3, sched4, ...).
    ''' </summary>
    Private Shared Serial As Integer

    Public Sub New()
        ' A registry of this process's own (Mono keeps it in files), so that test runs in other
        ' processes cannot point this service at their database; works if nothing read it yet.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "torrelio-registry-" & Diagnostics.Process.GetCurrentProcess().Id))
        ' The last argument is 0, and the port actually used is read back from Sql.Port after
        ' Start, never assumed.
        Sql = New SqlServerStandIn.TdsServer(Path.Combine(Folder, "sql"), "TEST", "Test_pw1", 0)
        Sql.Start()
        Dim master As String = "Data Source=127.0.0.1," & Sql.Port & ";User ID=sa;Password=Test_pw1;Encrypt=False"
        ' The database is created over the connection that has no Initial Catalog; every installer
        ' statement then runs against the new database, one connection per statement.
        ExecuteOn(master, "CREATE DATABASE [Devices] COLLATE SQL_Latin1_General_CP1_CI_AS;")
        ConnectionString = master & ";Initial Catalog=Devices"
        For Each statement As String In InstallerScript()
            ExecuteOn(ConnectionString, statement)
        Next
        ' Written before Service.Begin so the service started below finds this database; the old
        ' value is kept for Dispose.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\HMSSERVER")
            SavedConnectionString = key.GetValue("ConnectionString")
            key.SetValue("ConnectionString", ConnectionString)
        End Using
        ' Both values must be set before Begin. Send reads the same CommandPort field, and the
        ' short read timeout (3000) lets SilentControllerIsDroppedAfterTheReadTimeout see the drop
        ' within WaitFor's 15-second default.
        TORRELIOServer.[Global].CommandPort = FreePort()
        TORRELIOServer.[Global].ConnectionReadTimeout = 3000
        ' Comes last because the database, registry value and ports it depends on are all in place
        ' by now.
        Service.Begin()
    End Sub

    ''' <summary>The installer's statements (SQL_Operations.CreateDatabase) after CREATE DATABASE/USE.</summary>
    Private Shared Function InstallerScript() As IEnumerable(Of String)
        ' Each match is one serverConn.ExecuteNonQuery("...") call on a single line, because .
        ' never crosses a newline; the greedy group runs to the last "); on that line. The query
        ' is lazy and runs inside New's For Each.
        Dim source As String = ServiceDatabase.InstallerSource()
        ' Statements mentioning QuoteIdentifier are dropped. A literal broken by " +
        ' DateTime.Now.ToString("fmt") + " is rejoined with today's date in that format, using the
        ' invariant culture.
        Return From m As Match In Regex.Matches(source, "serverConn\.ExecuteNonQuery\(""(.*)""\);")
               Where Not m.Groups(1).Value.Contains("QuoteIdentifier")
               Select Regex.Replace(m.Groups(1).Value, """ \+ DateTime\.Now\.ToString\(""([^""]*)""[^)]*\) \+ """,
                                    Function(d) Date.Now.ToString(d.Groups(1).Value, CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Binding loopback port 0 lets the OS choose the port; the listener is stopped right away, so
    ''' the port is only reported here and not held.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Shared Sub ExecuteOn(ByVal cs As String, ByVal sql As String, ByVal ParamArray values() As Object)
        Using c As New SqlConnection(cs), cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        ExecuteOn(ConnectionString, sql, values)
    End Sub

    Public Function Rows(ByVal sql As String, ByVal ParamArray values() As Object) As DataRow()
        Using c As New SqlConnection(ConnectionString), cmd As New SqlCommand(sql, c), da As New SqlDataAdapter(cmd)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim t As New DataTable
            da.Fill(t)
            Return t.Select()
        End Using
    End Function

    Public Function Value(ByVal sql As String, ByVal ParamArray values() As Object) As String
        Dim r = Rows(sql, values)
        ' Returns "" both when there are no rows and when the first cell is DBNull, because
        ' Convert.ToString gives "" for DBNull; Trim lets callers compare with plain text such as
        ' "0".
        Return If(r.Length = 0, "", Convert.ToString(r(0)(0)).Trim)
    End Function

    ''' <summary>Is there a History row of the action id whose column is the text (Message: contains it)?</summary>
    Public Function Logged(ByVal actionID As Integer, ByVal column As String, ByVal text As String) As Boolean
        ' Message is matched by substring and every other column by trimmed equality, so Logged(0,
        ' "Message", "raw") matches any message that contains "raw".
        Return Rows("SELECT * FROM History WHERE ActionID = @p0", actionID).Any(
            Function(r) If(column = "Message", Convert.ToString(r(column)).Contains(text), Convert.ToString(r(column)).Trim = text))
    End Function

    ''' <summary>One request over the wire: 4-byte length, UTF-8 body; the reply likewise.</summary>
    Public Function Send(ByVal body As String) As String
        ' Opens a new connection for each request. The length prefix uses BitConverter, so it is
        ' in the machine's byte order. A reply length of 0 makes an empty array, ReadAll reads
        ' nothing and Send returns "".
        Using c As New TcpClient("127.0.0.1", TORRELIOServer.[Global].CommandPort)
            Dim s = c.GetStream()
            Dim b = Encoding.UTF8.GetBytes(body)
            s.Write(BitConverter.GetBytes(b.Length), 0, 4)
            s.Write(b, 0, b.Length)
            Dim size(3) As Byte
            ReadAll(s, size)
            Dim reply(BitConverter.ToInt32(size, 0) - 1) As Byte
            ReadAll(s, reply)
            Return Encoding.UTF8.GetString(reply)
        End Using
    End Function

    ''' <summary>
    ''' Read may return fewer bytes than asked for, so the loop continues until the buffer is full;
    ''' a 0 means the peer closed early and becomes an IOException.
    ''' </summary>
    Private Shared Sub ReadAll(ByVal s As Stream, ByVal buffer As Byte())
        Dim n As Integer = 0
        While n < buffer.Length
            Dim r = s.Read(buffer, n, buffer.Length - n)
            If r = 0 Then Throw New IOException("closed")
            n += r
        End While
    End Sub

    ''' <summary>
    ''' Checks the condition at least once even when seconds is 0, then every 200 ms until the
    ''' deadline. On timeout it returns False instead of throwing, and callers assert the result.
    ''' </summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            If condition() Then Return True
            Threading.Thread.Sleep(200)
        Loop While Date.Now < deadline
        Return False
    End Function

    ''' <summary>A device as the client adds it: network, device, its doors (0-based numbers).</summary>
    Public Function AddDevice(ByVal type As String, ByVal port As Integer, Optional ByVal password As String = "") As TestDevice
        ' The network row is inserted first and its ID is found by the unique name; the device row
        ' then points at it, and the password goes into Property4.
        Serial += 1
        Dim name As String = "dev" & Serial
        Execute("INSERT INTO Networks (Name, Type, IP, Port) VALUES (@p0, '1', '127.0.0.1', @p1)", name, port.ToString)
        Dim network As String = Value("SELECT NetworkID FROM Networks WHERE Name = @p0", name)
        Execute("INSERT INTO Devices (Enabled, DeviceName, DeviceType, NetworkID, Property1, Property4) VALUES (1, @p0, @p1, @p2, 'NA', @p3)", name, type, network, password)
        Dim device As New TestDevice With {.ID = Value("SELECT DeviceID FROM Devices WHERE DeviceName = @p0", name), .Port = port, .Name = name}
        ' Door count by type: "150" gives 8, "160" gives 4, "8" gives 2, and any other type
        ' ("100", "110") gives 1; doors are numbered from 0.
        Dim count As Integer = If(type = "150", 8, If(type = "160", 4, If(type = "8", 2, 1)))
        For i As Integer = 0 To count - 1
            Execute("INSERT INTO Doors (DoorName, Property1, DPSStatus, Property4, DoorNumber, UnlockDelay, DeviceID, MediaType) VALUES (@p0, '', '', '', @p1, '3', @p2, 'CARD')", name & "-" & i, i.ToString, CInt(device.ID))
            ' Door IDs are appended in DoorNumber order, so for a "150" Doors(7) is the door with
            ' DoorNumber "7".
            device.Doors.Add(Value("SELECT DoorID FROM Doors WHERE DoorName = @p0", name & "-" & i))
        Next
        Return device
    End Function

    ''' <summary>Starts a stand-in controller and its device, and connects it (102).</summary>
    Public Function Connect(ByVal type As String, Optional ByVal password As String = "") As TestDevice
        ' Port 0 lets the controller choose its port; the device row is then built on c.Port, so
        ' the service dials that controller.
        Dim c = Controllers.Add(type, 0, password)
        Dim device = AddDevice(type, c.Port, password)
        device.Controller = c
        ' The connect request returns before the link is up, so the state query 133 is polled
        ' until it answers "TRUE", and the assert fails after 15 s.
        Send("102|" & device.ID & "|||HIGH")
        Assert.True(WaitFor(Function() Send("133|" & device.ID) = "TRUE"), "device " & type & " connects")
        Return device
    End Function

    ''' <summary>
    ''' Disconnects (103) and disables a device so that nothing reconnects it, and waits until its
    ''' worker is gone: a worker that ends after its slot was handed on clears the new one.
    ''' </summary>
    Public Sub Retire(ByVal device As TestDevice)
        ' The WaitFor result is not asserted, so Retire returns after at most 15 s plus the fixed
        ' 500 ms pause even if a connection remains.
        Execute("UPDATE Devices SET Enabled = 0 WHERE DeviceID = @p0", CLng(device.ID))
        Send("103|" & device.ID & "|||HIGH")
        WaitFor(Function() device.Controller Is Nothing OrElse device.Controller.ConnectionCount = 0)
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>A schedule with interval 1 from start to end on the given days (Sun … Sat, Hol).</summary>
    Public Function AddSchedule(ByVal start As String, ByVal [end] As String, ByVal ParamArray days() As String) As String
        ' Only interval 1 carries start and end (bound as @p0 and @p1) and the chosen days;
        ' intervals 2 to 8 get '0000' to '0000' with every day flag 0. That makes 81 columns,
        ' counting ScheduleName.
        Serial += 1
        Dim columns As New List(Of String) From {"ScheduleName"}
        Dim values As New List(Of String) From {"'sched" & Serial & "'"}
        For k As Integer = 1 To 8
            columns.Add("Interval" & k & "Start") : values.Add(If(k = 1, "@p0", "'0000'"))
            columns.Add("Interval" & k & "End") : values.Add(If(k = 1, "@p1", "'0000'"))
            For Each d As String In {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Hol"}
                ' Day flags are written into the SQL as literals; for example, days {"Hol"} sets
                ' Hol1 to 1 and Sun1 through Sat1 to 0.
                columns.Add(d & k) : values.Add(If(k = 1 AndAlso days.Contains(d), "1", "0"))
            Next
        Next
        Execute("INSERT INTO Schedules (" & String.Join(",", columns) & ") VALUES (" & String.Join(",", values) & ")", start, [end])
        Return Value("SELECT ScheduleID FROM Schedules WHERE ScheduleName = @p0", "sched" & Serial)
    End Function

    ''' <summary>
    ''' The first three letters of the English DayOfWeek name, matching AllDays; it is computed once
    ''' when the class loads, so a run that crosses midnight keeps the earlier day.
    ''' </summary>
    Public Shared ReadOnly Today As String = Date.Now.DayOfWeek.ToString().Substring(0, 3)
    Public Shared ReadOnly AllDays As String() = {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"}

    ''' <summary>An active card of a new cardholder, with access level "level" on the door at the schedule.</summary>
    Public Sub AddCard(ByVal card As String, ByVal doorID As String, ByVal scheduleID As String, Optional ByVal expires As Date? = Nothing)
        ' The cardholder is found again by FirstName, which is the card number, so each card
        ' number may be added only once per database.
        Execute("INSERT INTO Cardholders (FirstName, LastName) VALUES (@p0, 'Tester')", card)
        Dim holder As String = Value("SELECT ID FROM Cardholders WHERE FirstName = @p0", card)
        ' CardExpires is True only when expires is given; otherwise ExpirationDate is a year from
        ' today. The access level is "L" plus the card number.
        Execute("INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, ExpirationDate, PanicModeSetCard, PanicModeResetCard) VALUES (@p0, @p1, @p2, @p3, 'Active', @p4, @p5, 0, 0)",
                card, holder, "L" & card, Date.Now, expires.HasValue, If(expires, Date.Today.AddYears(1)))
        ' Links that access level to the door and the schedule; tests add more rows with the same
        ' "L" ID to grant further doors.
        Execute("INSERT INTO AccessLevelMatrix (AccessLevelID, DoorID, DoorName, ScheduleID, ScheduleName) VALUES (@p0, @p1, '', @p2, '')", "L" & card, doorID, scheduleID)
    End Sub

    ''' <summary>
    ''' The timers are stopped before OnStop so none fires while the service shuts down.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TORRELIOServer.[Global].ReconnectTimer.Stop()
        TORRELIOServer.[Global].SixtySecond.Stop()
        TORRELIOServer.[Global].SQLDBCommandProcessorTimer.Stop()
        Service.Finish()
        Threading.Thread.Sleep(1500)
        ' Global's members are shared, so the next fixture in the process starts on these same
        ' timers; that is why ReconnectTimer is stopped again and MainQueueEvent is replaced with
        ' an unsignalled one.
        TORRELIOServer.[Global].ReconnectTimer.Stop()
        TORRELIOServer.[Global].MainQueueEvent = New Threading.AutoResetEvent(False)
        Controllers.Dispose()
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\HMSSERVER")
            If SavedConnectionString Is Nothing Then key.DeleteValue("ConnectionString", False) Else key.SetValue("ConnectionString", SavedConnectionString)
        End Using
        ' The SQL server stops only after the service, which used it, has stopped.
        Sql.Stop()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' ID and door IDs are kept as the text Value returned, so callers convert with CInt or CLng where
''' a typed parameter is needed.
''' </summary>
Public Class TestDevice
    Public ID As String
    Public Name As String
    Public Port As Integer
    Public Doors As New List(Of String)
    Public Controller As Controller

    Public ReadOnly Property Channel As String
        Get
            ' The same text as Location in the History rows the tests check.
            Return "127.0.0.1:" & Port
        End Get
    End Property
End Class

Public Class ServiceUnderTest
    Inherits TORRELIOServer.Main

    Public Sub Begin()
        ' OnStart receives Nothing as its arguments.
        OnStart(Nothing)
    End Sub

    Public Sub Finish()
        OnStop()
    End Sub
End Class

''' <summary>
''' Every test class in the "Devices" collection shares one DeviceFixture, and xUnit does not run
''' tests in the same collection in parallel.
''' </summary>
<CollectionDefinition("Devices")>
Public Class DevicesCollection
    Implements ICollectionFixture(Of DeviceFixture)
End Class
