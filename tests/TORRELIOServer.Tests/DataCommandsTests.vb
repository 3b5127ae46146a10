Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports TORRELIOServer

''' <summary>
''' The client's data commands (5xx/6xx) over the wire to the listener, one test per group, on a
''' database made as the installer makes it and checked as the service checks it at start.
''' </summary>
<Collection("Service")>
Public Class DataCommandsTests
    Implements IDisposable

    ''' <summary>
    ''' Runs the service's listener loop for as long as this test instance lives; Dispose aborts it.
    ''' </summary>
    Private ReadOnly Listener As New Thread(AddressOf AsynchronousSocketListener.StartListening)

    ''' <summary>
    ''' The order matters: schema, then procedures and stamps, then the integrity check, then the
    ''' port, and only then the listener start.
    ''' </summary>
    Public Sub New(db As ServiceDatabase)
        Dim cs As String = db.Create()
        ' ServiceDatabase makes the installer's tables; its procedures and change-stamp rows are added here.
        Dim script As String = ServiceDatabase.InstallerSource()
        ' Collects each "CREATE PROCEDURE …" text that the installer source passes to
        ' ExecuteNonQuery("…") and runs it on the test database.
        For Each m As Match In Regex.Matches(script, "ExecuteNonQuery\(""(CREATE PROCEDURE [^""]+)""\)")
            ServiceDatabase.Execute(cs, m.Groups(1).Value)
        Next
        ' Every "xxxLastChange" row in the installer's inserts, except DatabaseLastChange, is
        ' added with a timestamp one day in the past.
        For Each m As Match In Regex.Matches(script, "VALUES\('(\w+LastChange)','")
            If m.Groups(1).Value <> "DatabaseLastChange" Then ServiceDatabase.Execute(cs, "INSERT INTO DatabaseParameters (Parameter, Timestamp) VALUES (@p, @v)", m.Groups(1).Value, Date.Now.AddDays(-1))
        Next
        ' A late-bound call on an instance of DatabaseChecker created from its name in the service
        ' assembly.
        Activator.CreateInstance(GetType(Main).Assembly.GetType("TORRELIOServer.DatabaseChecker")).DatabaseIntegrityCheck()
        ' Binding to port 0 lets the OS choose a free port. That number is then released and
        ' stored in CommandPort for the listener to bind.
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        [Global].CommandPort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Listener.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Abort()
    End Sub

    ''' <summary>
    ''' One request as the client sends it ("code|field|…"), the reply text.
    ''' </summary>
    Private Shared Function Send(ParamArray parts() As String) As String
        ' Up to 50 attempts, 100 ms apart (about 5 s), cover the time before the listener thread
        ' is accepting; after that a TimeoutException is thrown.
        For attempt As Integer = 1 To 50
            Try
                Using client As New TcpClient("127.0.0.1", [Global].CommandPort)
                    Dim stream As NetworkStream = client.GetStream()
                    Dim body As Byte() = Encoding.UTF8.GetBytes(String.Join("|", parts))
                    ' The frame is a 4-byte BitConverter length followed by the UTF-8 body; for
                    ' example, "609" is sent as length 3 and then 3 bytes. The reply is read back
                    ' the same way.
                    stream.Write(BitConverter.GetBytes(body.Length), 0, 4)
                    stream.Write(body, 0, body.Length)
                    Dim reader As New BinaryReader(stream)
                    Return Encoding.UTF8.GetString(reader.ReadBytes(reader.ReadInt32()))
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException()
    End Function

    ''' <summary>
    ''' A dataset reply read as the client reads it: Split('|'), schema, then data.
    ''' </summary>
    Private Shared Function ReadDataset(reply As String) As DataSet
        Dim parts As String() = reply.Split("|"c)
        Dim ds As New DataSet
        ds.ReadXmlSchema(New StringReader(parts(0)))
        ds.ReadXml(New StringReader(parts(1)))
        Return ds
    End Function

    Private Shared Function AddCardholder(first As String, admin As Boolean, login As String, password As String) As String
        ' The hash is made on the test's side and sent as hex without dashes (36 bytes give 72
        ' characters); an empty password sends an empty field.
        Dim hex As String = If(password = "", "", BitConverter.ToString(New Cryptography().CreateDBPassword(password)).Replace("-", ""))
        Dim fields As New List(Of String) From {"521", first, "Last"}
        fields.AddRange(Enumerable.Repeat("", 31))
        ' Together these make 37 parts: code, first name, last name, 31 empty fields, the admin
        ' flag as "True"/"False", the login and the hash.
        fields.AddRange({admin.ToString, login, hex})
        Return Send(fields.ToArray)
    End Function

    <Fact>
    Public Sub LoginChecksAdministratorPassword()
        Dim id As String = AddCardholder("Ann", True, "boss", "secret")
        AddCardholder("Bob", False, "clerk", "secret")
        ' Code 500 succeeds only for the administrator with the right password; the non-admin with
        ' the same password gets "False".
        Assert.Equal("True", Send("500", "boss", "secret"))
        Assert.Equal("False", Send("500", "boss", "wrong"))
        Assert.Equal("False", Send("500", "clerk", "secret"))
        Assert.Equal(id, Send("501", "boss"))
        Assert.Equal("FAILURE", Send("501", "clerk"))
        Assert.Equal("Ann", Send("502", id))
        Assert.Equal("Last", Send("503", id))
    End Sub

    <Fact>
    Public Sub CardholdersAndCards()
        ' The 609 stamp must change once a cardholder is added.
        Dim stamp As String = Send("609")
        Dim id As String = AddCardholder("Cy", False, "", "")
        Assert.NotEqual(stamp, Send("609"))
        Dim cards As New DataSet
        cards.Tables.Add("Cards")
        ' The Cards columns that command 520 reads, sent with the schema, the data and the
        ' cardholder ID.
        For Each c In {"CardID", "AccessLevel", "Status", "CardExpires", "ExpirationDate", "DateCulture", "PanicModeSetCard", "PanicModeResetCard"}
            cards.Tables(0).Columns.Add(c)
        Next
        cards.Tables(0).Rows.Add("1234", "NA", "Active", "True", "12/31/2030", "en-US", "False", "False")
        Send("520", cards.GetXmlSchema, cards.GetXml, id)
        Assert.Equal("1234", ReadDataset(Send("533", id)).Tables("Cards").Rows(0)("CardID").ToString.Trim)
        Assert.Equal("True", Send("532", "1234"))
        Assert.Equal("False", Send("538", "1234", id, "NA", "Active", "False"))
        Assert.Equal("True", Send("588", "1234"))
        ' The stored date comes back with a time of day, formatted as "12:00 AM".
        Assert.Equal("12/31/2030 12:00 AM", Send("589", "1234"))
        Assert.Equal("4", Send("534"))
        Assert.Equal("Last, Cy", Send("575", id))
        ' After 528 with these fields, 571 reports 0 and 517 returns no Cardholders rows.
        Send("528", id, "Last, Cy", "1")
        Assert.Equal("0", Send("571"))
        Assert.Equal(0, ReadDataset(Send("517")).Tables("Cardholders").Rows.Count)
    End Sub

    <Fact>
    Public Sub AddDeviceCreatesNetworkAndDoorsPerType()
        Dim stamp As String = Send("610")
        ' Each pair is a device type and the count that 591 must return for it; for example, type
        ' 160 gives 4.
        For Each t In {"150|8", "160|4", "8|2", "100|1", "110|1"}
            Dim id As String = Send("509", "Dev", t.Split("|"c)(0), "127.0.0.1", "3001", "")
            Assert.Equal(t.Split("|"c)(1), Send("591", id))
            Assert.Equal("True", Send("608", id))
            Assert.Equal("127.0.0.1", Send("510", id))
            Assert.Equal("3001", Send("590", id))
        Next
        Assert.NotEqual(stamp, Send("610"))
        Dim device As String = Send("509", "Front", "160", "127.0.0.1", "3002", "pw")
        ' Command 593 maps a device and door index 3 to a door ID, and 542 maps that door back to
        ' its device.
        Dim door As String = Send("593", device, "3")
        Assert.Equal(device, Send("542", door))
        Send("545", "Back door", door)
        Assert.Equal("Back door", Send("601", door))
        Send("547", door, "Always")
        Assert.Equal("3", ServiceDatabase.Scalar("SELECT DoorIndex FROM UnlockSchedules WHERE DoorID = '" & door & "'"))
        Send("607", device, "False")
        Assert.Equal("False", Send("608", device))
        ' Two type-160 devices exist at this point: the one from the loop and "Front".
        Assert.Equal("2", Send("585", "SELECT count( * ) as total_record FROM Devices WHERE DeviceType = '160'"))
    End Sub

    <Fact>
    Public Sub AccessLevelsAndMatrix()
        Dim stamp As String = Send("611")
        Dim id As String = Send("507", "Staff")
        Assert.NotEqual(stamp, Send("611"))
        Send("508", id, "1", "Door 1", "Always", "Always")
        Send("551", id, "Workers")
        Assert.Equal("Workers", Send("536", id))
        Assert.Equal("1", Send("505"))
        ' Removing the matrix row added by 508 leaves AccessLevelMatrix empty, so 505 drops from 1
        ' to 0.
        Send("600", id, "Workers", "1", "PC")
        Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM AccessLevelMatrix"))
        Assert.Equal("0", Send("505"))
    End Sub

    <Fact>
    Public Sub SchedulesAndHolidays()
        Dim stamps As String() = {Send("612"), Send("613"), Send("614")}
        Dim ds As New DataSet
        ' Only the schema is taken from this 506 reply, to build a row with the table's column
        ' types.
        ds.ReadXmlSchema(New StringReader(Send("506", "SELECT * FROM Schedules;", "Schedules").Split("|"c)(0)))
        Dim row As DataRow = ds.Tables("Schedules").NewRow
        row("ScheduleName") = "Day"
        row("Interval1Start") = "0800"
        row("Mon1") = 1
        ds.Tables("Schedules").Rows.Add(row)
        Send("515", ds.GetXmlSchema, ds.GetXml)
        ' The table is read again to get the ScheduleID that the database generated.
        Dim saved As DataSet = ReadDataset(Send("506", "SELECT * FROM Schedules", "Schedules"))
        Dim id As String = saved.Tables(0).Rows(0)("ScheduleID").ToString
        Assert.Equal("Day", Send("549", id))
        saved.Tables(0).Rows(0)("ScheduleName") = "Night"
        ' Command 552 receives the old name "Day" together with the edited data.
        Send("552", saved.GetXmlSchema, saved.GetXml, "Day")
        Assert.Equal("Night", Send("549", id))
        Send("513", "Fair", "07/04/2030 08:00 AM", "07/04/2030 05:00 PM")
        Send("514", "New Year", "1", "1", "0000", "1", "1", "2359")
        Assert.Equal({"1", "1"}, {ServiceDatabase.Scalar("SELECT COUNT(*) FROM EventHolidays"), ServiceDatabase.Scalar("SELECT COUNT(*) FROM RecurringHolidays")})
        Send("598", id)
        ' After the delete with 598, the name lookup returns "".
        Assert.Equal("", Send("549", id))
        ' Each of the three stamps must differ from all three values read at the start.
        Assert.DoesNotContain(Send("612"), stamps)
        Assert.DoesNotContain(Send("613"), stamps)
        Assert.DoesNotContain(Send("614"), stamps)
    End Sub

    <Fact>
    Public Sub EmailSettingsAndTriggers()
        Send("562", "127.0.0.1", "True", "user", "pass", "1", "False", "door@example.com")
        ' The settings are read back with codes 554–560 in a different order from the one 562
        ' writes them.
        Assert.Equal({"127.0.0.1", "user", "pass", "True", "1", "False", "door@example.com"},
                     {"554", "555", "556", "557", "558", "559", "560"}.Select(Function(c) Send(c)).ToArray)
        Send("569", "7", "a@example.com", "note", "1")
        Send("570", "1234", "b@example.com", "note", "1")
        ' Deletes the card alert just added, by its highest AlertID.
        Send("574", ServiceDatabase.Scalar("SELECT MAX(AlertID) FROM EmailAlertsCards"))
        Assert.Equal({"1", "0"}, {ServiceDatabase.Scalar("SELECT COUNT(*) FROM EmailAlertsCardholders"), ServiceDatabase.Scalar("SELECT COUNT(*) FROM EmailAlertsCards")})
        ' Command 561 is expected to reply with text starting with "Email could not be sent".
        Assert.StartsWith("Email could not be sent", Send("561", "Test", "Body", "to@example.com", "door@example.com", ""))
    End Sub

    <Fact>
    Public Sub PurgeSyncAndFieldSettings()
        Send("540", "30")
        Send("583", "0130")
        Send("615", "07:30")
        Send("584", "Data3", "Badge")
        ' Each setting written above is read back through its paired code.
        Assert.Equal({"30", "0130", "07:30", "Badge"}, {Send("539"), Send("582"), Send("516"), Send("518", "Data3")})
        Send("504", "old entry", "MESSAGE", "1", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Assert.Equal("1", ServiceDatabase.Scalar("SELECT COUNT(*) FROM History WHERE Message = 'old entry'"))
        ' Command 580 with tomorrow's date removes the entry written just before.
        Send("580", Date.Now.AddDays(1).ToShortDateString, "1")
        Assert.Equal("0", ServiceDatabase.Scalar("SELECT COUNT(*) FROM History WHERE Message = 'old entry'"))
    End Sub

    <Fact>
    Public Sub DatasetReplyEscapesBarInData()
        ' Written straight to the database, so the '|' reaches the reply unchanged by the client.
        ServiceDatabase.Execute(LoadConnectionString(), "INSERT INTO Cardholders (FirstName) VALUES (@p)", "A|B")
        Dim reply As String = Send("506", "SELECT FirstName FROM Cardholders", "Cardholders")
        ' Exactly two parts mean the bar inside the data does not split the reply.
        Assert.Equal(2, reply.Split("|"c).Length)
        Assert.Equal("A|B", ReadDataset(reply).Tables("Cardholders").Rows(0)(0).ToString.Trim)
    End Sub
End Class
