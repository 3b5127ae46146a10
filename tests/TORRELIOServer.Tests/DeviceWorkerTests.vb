Imports ControllerStandIn

''' <summary>
''' The device jobs, each started by the client's command over the wire and carried out by the
''' worker ComProcessor starts for the device type, against the controller stand-in; then the
''' access rules and protocol error paths they rest on.
''' </summary>
<Collection("Devices")>
Public Class DeviceWorkerTests
    Private ReadOnly F As DeviceFixture

    Public Sub New(ByVal fixture As DeviceFixture)
        F = fixture
    End Sub

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Return DeviceFixture.WaitFor(condition, seconds)
    End Function

    ''' <summary>
    ''' Counts the F200 commands received before sending, so an F200 from an earlier sync cannot
    ''' satisfy the wait; up to 60 s is allowed for a new one to arrive.
    ''' </summary>
    Private Sub Sync(ByVal d As TestDevice, ByVal request As String)
        Dim swaps As Integer = d.Controller.ReceivedSoFar().Count(Function(c) c = "F200")
        F.Send(request)
        Assert.True(WaitFor(Function() d.Controller.ReceivedSoFar().Count(Function(c) c = "F200") > swaps, 60), "sync " & request)
    End Sub

    <Fact>
    Public Sub ConnectAndDisconnect()
        ' After connecting, the device's Property1 gets a text ending in " ms.", and the eighth
        ' door's DPSStatus and Property1 become "0".
        Dim d = F.Connect("150")
        Assert.True(WaitFor(Function() F.Value("SELECT Property1 FROM Devices WHERE DeviceID = @p0", CLng(d.ID)).EndsWith(" ms.")))
        Assert.True(WaitFor(Function() F.Value("SELECT DPSStatus FROM Doors WHERE DoorID = @p0", CInt(d.Doors(7))) = "0"))
        Assert.Equal("0", F.Value("SELECT Property1 FROM Doors WHERE DoorID = @p0", CInt(d.Doors(7))))
        ' Connecting logs action 999 with the channel as Location; retiring later logs 998.
        Assert.True(F.Logged(999, "Location", d.Channel))
        F.Retire(d)
        Assert.True(WaitFor(Function() F.Send("133|" & d.ID) = "FALSE" AndAlso d.Controller.ConnectionCount = 0))
        Assert.True(WaitFor(Function() F.Logged(998, "Location", d.Channel)))
    End Sub

    <Fact>
    Public Sub VersionTimeAndRawCommandOverTheEncryptedLink()
        ' Password "k3y" makes the link encrypted; the three raw 104 requests must pass through it
        ' unchanged.
        Dim d = F.Connect("160", "k3y")
        F.Send("104|" & d.ID & "|F000|POST|HIGH|201")
        F.Send("104|" & d.ID & "|t||HIGH|202")
        F.Send("104|" & d.ID & "|F010105|SUCCESS|HIGH|203|Access Granted by Operator: raw|" & d.Name & "|OK")
        Assert.True(WaitFor(Function() F.Logged(0, "Message", "MelvezaOne 4 Door Controller 36.30")))
        Assert.True(WaitFor(Function() F.Logged(437, "Location", d.Channel)))
        Assert.True(WaitFor(Function() F.Logged(0, "Message", "Access Granted by Operator: raw")))
        ' Doors(1) is the controller's second door, opened by the raw F010105 sent above.
        Assert.True(d.Controller.Doors(1).Unlocked)
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub DoorModesForEveryType()
        ' One device of each type. The global requests 126, 127 and 128 carry no device ID, and
        ' each must set every door of every device to its mode.
        Dim devices = {"150", "100", "110", "8"}.Select(Function(t) F.Connect(t)).ToArray()
        Dim modes = {DoorMode.LockDown, DoorMode.Passage, DoorMode.Normal}
        Dim codes = {"126", "127", "128"}
        For m As Integer = 0 To 2
            F.Send(codes(m))
            For Each d In devices
                ' The lambda reads m while WaitFor runs, before the loop advances, so it always
                ' checks the current mode; the loop ends in Normal, which the unlock checks below
                ' start from.
                Assert.True(WaitFor(Function() d.Controller.Doors.All(Function(x) x.Mode = modes(m))), codes(m) & " type " & d.Controller.Type)
            Next
        Next
        Dim one = devices(0), pico = devices(1), j = devices(2), t8 = devices(3)
        ' Raw requests in each type's own syntax: first-person-in on the "150"'s third door and
        ' the type-8 device's second door, and unlocks on the doors checked below.
        F.Send("104|" & one.ID & "|F4812|SUCCESS|HIGH|203|First person in feature enabled.|door|OK")
        F.Send("104|" & t8.ID & "|X0651|SUCCESS|HIGH|203|First person in feature enabled.|door|O")
        F.Send("104|" & one.ID & "|F010305|SUCCESS|HIGH|203|Access Granted by Operator: t|door|OK")
        F.Send("104|" & pico.ID & "|F0105" & ChrW(3) & "UNLOCKEDBYADMIN0||HIGH|201")
        F.Send("104|" & j.ID & "|5|SUCCESS|HIGH|230|Access Granted by Operator: t|door")
        F.Send("104|" & t8.ID & "|^05||HIGH|200")
        Assert.True(WaitFor(Function() one.Controller.Doors(2).FirstPersonIn AndAlso t8.Controller.Doors(1).FirstPersonIn))
        Assert.True(WaitFor(Function() {one.Controller.Doors(3), pico.Controller.Doors(0), j.Controller.Doors(0), t8.Controller.Doors(1)}.All(Function(x) x.Unlocked)))
        ' Only the Pico unlock is also expected to log action 450 with its door name.
        Assert.True(WaitFor(Function() F.Logged(450, "DoorName", pico.Name & "-0")))
        For Each d In devices
            F.Retire(d)
        Next
    End Sub

    <Fact>
    Public Sub SyncSendsTheListsToTheController()
        Dim d = F.Connect("150")
        ' Card 5001 uses an all-day schedule at door 0 and 'Always' at door 1, and has no row for
        ' door 2; door 0 also gets an unlock schedule.
        Dim allDay = F.AddSchedule("0000", "2359", DeviceFixture.AllDays)
        F.AddCard("5001", d.Doors(0), allDay)
        F.Execute("INSERT INTO AccessLevelMatrix (AccessLevelID, DoorID, DoorName, ScheduleID, ScheduleName) VALUES ('L5001', @p0, '', 'Always', '')", d.Doors(1))
        F.Execute("INSERT INTO UnlockSchedules (DoorID, DoorIndex, ScheduleID) VALUES (@p0, '0', @p1)", d.Doors(0), allDay)
        ' A holiday 30 to 31 days ahead, so EventHolidays is not empty after the sync and today is
        ' not affected.
        F.Execute("INSERT INTO EventHolidays (Name, StartDate, EndDate) VALUES ('event', @p0, @p1)", Date.Today.AddDays(30), Date.Today.AddDays(31))
        ' A device sync (106) followed by two global requests without a device ID, each waited for
        ' through its own F200.
        For Each request In {"106|" & d.ID & "|||HIGH", "109||||HIGH", "138||||HIGH"}
            Sync(d, request)
        Next
        ' The bank checked is the controller's active one; Cards(n) holds the cards for door n.
        Dim bank = CType(d.Controller, OneController).Active
        Assert.True(CType(d.Controller, OneController).InSchedule(0, bank.Cards(0)("5001").Schedule))
        ' 'Always' becomes schedule number 0 in the controller.
        Assert.Equal(0, bank.Cards(1)("5001").Schedule)
        Assert.False(bank.Cards(2).ContainsKey("5001"))
        Assert.Equal(999, bank.UnlockSchedule(0))
        Assert.Null(bank.UnlockSchedule(1))
        Assert.NotEmpty(bank.EventHolidays)
        ' With an unlock schedule covering the whole day, door 0 ends up unlocked and action 405
        ' is logged with its name.
        Assert.True(WaitFor(Function() d.Controller.Doors(0).Unlocked AndAlso F.Logged(405, "DoorName", d.Name & "-0")))
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub CardsReadAtTheOneAreLoggedAndAlerted()
        Dim d = F.Connect("150")
        ' 6002's schedule leaves out today, so it is refused by time; 6009 has no card row at all.
        F.AddCard("6001", d.Doors(0), F.AddSchedule("0000", "2359", DeviceFixture.AllDays))
        F.AddCard("6002", d.Doors(0), F.AddSchedule("0000", "2359", DeviceFixture.AllDays.Where(Function(x) x <> DeviceFixture.Today).ToArray()))
        F.Execute("INSERT INTO EmailAlertsCards (CardID, Email, Comments) VALUES ('6001', 'guard@example.test', '')")
        Sync(d, "106|" & d.ID & "|||HIGH")
        For Each card In {"6001", "6002", "6009"}
            F.Controllers.PresentCard(d.Port, 0, card)
        Next
        ' Each card gets a different action in History: 400 for 6001, 402 for 6002 and 401 for
        ' 6009.
        Assert.True(WaitFor(Function() F.Logged(400, "CardID", "6001")))
        Assert.True(WaitFor(Function() F.Logged(402, "CardID", "6002")))
        Assert.True(WaitFor(Function() F.Logged(401, "CardID", "6009")))
        ' Only 6001 has an alert row, so action 1033 is logged with its address in the Message.
        Assert.True(WaitFor(Function() F.Logged(1033, "Message", "guard@example.test")))
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub QueryBeforeAddingAndRebootTheAdaptor()
        Dim plain = F.Controllers.Add("150")
        Dim secret = F.Controllers.Add("160", 0, "k3y")
        ' Query requests name the controller by IP and port with no device row; 107 is plain,
        ' while 139 carries the password as its last field.
        Assert.Equal("MelvezaOne Version 8 Door 36.30", F.Send("107|127.0.0.1|" & plain.Port & "||||"))
        Assert.Equal("MelvezaOne 4 Door Controller 36.30", F.Send("139|127.0.0.1|" & secret.Port & "||||k3y"))
        Dim d = F.Connect("110")
        ' Port 87 is used as given by the test; the reboot request 130 names the device, and the
        ' log names the adaptor's address.
        F.Controllers.AddAdaptor(87)
        F.Send("130|" & d.ID)
        Assert.True(WaitFor(Function() F.Logged(950, "Message", "127.0.0.1:87")))
        Assert.Equal(1, F.Controllers.AdaptorReboots)
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub QueryOfAControllerThatNeverAnswersGivesErrorWithinTheDeadline()
        ' The worker holds the encrypted controller's connection; the plain F000 gets no reply.
        Dim d = F.Connect("150", "k3y")
        ' Run on a task so the test can limit its own wait to 25 s instead of blocking on Send.
        Dim query = Threading.Tasks.Task.Run(Function() F.Send("107|127.0.0.1|" & d.Port & "||||"))
        Assert.True(query.Wait(25000), "the query answers within its deadline")
        Assert.Equal("Error", query.Result)
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub ReconnectAfterRestartAndMonitorUnlock()
        ' The replacement controller takes over the same port, so the device row stays valid.
        Dim d = F.Connect("8")
        d.Controller.Stop()
        Assert.True(WaitFor(Function() F.Send("133|" & d.ID) = "FALSE"), "dropped")
        d.Controller = F.Controllers.Add("8", d.Port)
        ' Shortened so the reconnect happens within WaitFor's 15 s; the Finally restores
        ' ReconnectInterval even if the assert fails, since the timer is shared with later tests.
        TORRELIOServer.[Global].ReconnectTimer.Interval = 1000
        Try
            Assert.True(WaitFor(Function() F.Send("133|" & d.ID) = "TRUE"), "reconnected")
        Finally
            TORRELIOServer.[Global].ReconnectTimer.Interval = TORRELIOServer.[Global].ReconnectInterval
        End Try
        F.Retire(d)
        Dim one = F.Connect("150")
        ' A queued 'RTE' command for the fourth door is expected to reach the controller as
        ' F010303.
        F.Execute("INSERT INTO CommandQueue (Command, Parameter1) VALUES ('RTE', @p0)", one.Doors(3))
        Assert.True(WaitFor(Function() one.Controller.ReceivedSoFar().Contains("F010303")))
        Assert.True(WaitFor(Function() F.Logged(0, "Message", "Access Granted by Operator: SQL_DB_ADMIN")))
        ' Value returns "" once no row matches, so this checks that the command row was removed
        ' after it ran.
        Assert.Equal("", F.Value("SELECT Command FROM CommandQueue WHERE Parameter1 = @p0", one.Doors(3)))
        F.Retire(one)
    End Sub

    ' The access rules the service applies itself (J and Pico send the card, the service decides),
    ' then the protocol error paths.

    <Fact>
    Public Sub HolidayIntervalGrantsOnARecurringHoliday()
        Dim d = F.Connect("110")
        ' The schedule allows only the holiday day type, so the grant depends on today being a
        ' recurring holiday.
        F.AddCard("7001", d.Doors(0), F.AddSchedule("0000", "2359", "Hol"))
        F.Execute("INSERT INTO RecurringHolidays (Name, StartMonth, StartDate, StartTime, EndMonth, EndDate, EndTime) VALUES ('today', @p0, @p1, '0000', @p0, @p1, '2359')", Date.Now.Month.ToString, Date.Now.Day.ToString)
        F.Controllers.PresentCard(d.Port, 0, "7001")
        Assert.True(WaitFor(Function() F.Logged(400, "CardID", "7001")))
        Assert.True(WaitFor(Function() d.Controller.Doors(0).Unlocked))
        F.Retire(d)
        ' A holiday that began before today counts whatever today's day number or time: from
        ' 23:59 yesterday (on 1 January, from midnight) to 23:59 today.
        F.Execute("DELETE FROM RecurringHolidays")
        ' Format "Hmm" has no leading zero for hours: 23:59 gives "2359" and midnight gives "000".
        Dim since As Date = If(Date.Today.DayOfYear = 1, Date.Today, Date.Today.AddMinutes(-1))
        F.Execute("INSERT INTO RecurringHolidays (Name, StartMonth, StartDate, StartTime, EndMonth, EndDate, EndTime) VALUES ('since yesterday', @p0, @p1, @p2, @p3, @p4, '2359')", since.Month.ToString, since.Day.ToString, since.ToString("Hmm"), Date.Now.Month.ToString, Date.Now.Day.ToString)
        For Each type As String In {"110", "100"}
            Dim h = F.Connect(type)
            ' Card numbers "70110" and "70100" differ per type, which AddCard requires.
            Dim card As String = "70" & type
            F.AddCard(card, h.Doors(0), F.AddSchedule("0000", "2359", "Hol"))
            F.Controllers.PresentCard(h.Port, 0, card)
            Assert.True(WaitFor(Function() F.Logged(400, "CardID", card)), type)
            F.Retire(h)
        Next
    End Sub

    <Fact>
    Public Sub ExpiredCardIsDenied()
        Dim d = F.Connect("110")
        ' Expires yesterday while the schedule is 'Always', so only the expiry can explain the
        ' refusal 404.
        F.AddCard("7101", d.Doors(0), "Always", Date.Today.AddDays(-1))
        F.Controllers.PresentCard(d.Port, 0, "7101")
        Assert.True(WaitFor(Function() F.Logged(404, "CardID", "7101")))
        Assert.False(d.Controller.Doors(0).Unlocked)
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub ReswipeIntervalCountsOnlyGrantsAtDoorsWithAnInterval()
        Dim j = F.Connect("110")
        Dim pico = F.Connect("100")
        ' Only j's door has a reswipe interval ('1 Hour(s)'); the Pico door has none.
        F.Execute("UPDATE Doors SET Property4 = '1 Hour(s)' WHERE DoorID = @p0", CInt(j.Doors(0)))
        F.AddCard("7201", j.Doors(0), "Always")
        F.Execute("INSERT INTO AccessLevelMatrix (AccessLevelID, DoorID, DoorName, ScheduleID, ScheduleName) VALUES ('L7201', @p0, '', 'Always', '')", pico.Doors(0))
        ' The grant at the Pico door comes first and does not count, so j's first swipe is still
        ' granted (400) and only its second gets 405.
        F.Controllers.PresentCard(pico.Port, 0, "7201")
        Assert.True(WaitFor(Function() F.Logged(400, "DoorID", pico.Doors(0))))
        F.Controllers.PresentCard(j.Port, 0, "7201")
        Assert.True(WaitFor(Function() F.Logged(400, "DoorID", j.Doors(0))))
        F.Controllers.PresentCard(j.Port, 0, "7201")
        Assert.True(WaitFor(Function() F.Logged(405, "CardID", "7201")))
        F.Retire(j)
        F.Retire(pico)
    End Sub

    <Fact>
    Public Sub FirstPersonInHoldsTheUnlockScheduleUntilAGrantAndItsEndReleasesTheDoor()
        Dim d = F.Connect("100")
        ' Action 225 with no raw command turns on first-person-in for the Pico door, which is
        ' logged as action 0 with the door name as Location.
        F.Send("104|" & d.ID & "||SUCCESS|HIGH|225|First person in feature enabled.|door|OK")
        Assert.True(WaitFor(Function() F.Logged(0, "Location", d.Name & "-0")))
        F.AddCard("7301", d.Doors(0), "Always")
        F.Execute("INSERT INTO UnlockSchedules (DoorID, DoorIndex, ScheduleID) VALUES (@p0, '0', @p1)", d.Doors(0), F.AddSchedule("0000", "2359", DeviceFixture.AllDays))
        ' After 2.5 s the door is still Normal even though an all-day unlock schedule now exists,
        ' so the schedule waits for a grant.
        Threading.Thread.Sleep(2500)
        Assert.Equal(DoorMode.Normal, d.Controller.Doors(0).Mode)
        F.Controllers.PresentCard(d.Port, 0, "7301")
        Assert.True(WaitFor(Function() d.Controller.Doors(0).Mode = DoorMode.Passage AndAlso F.Logged(440, "DoorName", d.Name & "-0")))
        ' Set to normal during the period, the door still leaves the schedule when it ends: the next grant unlocks.
        F.Send("128")
        Assert.True(WaitFor(Function() d.Controller.Doors(0).Mode = DoorMode.Normal))
        F.Execute("DELETE FROM UnlockSchedules WHERE DoorID = @p0", d.Doors(0))
        ' After the unlock schedule is removed, the second presentation is checked by counting two
        ' 400 rows for the card.
        Threading.Thread.Sleep(2500)
        F.Controllers.PresentCard(d.Port, 0, "7301")
        Assert.True(WaitFor(Function() F.Rows("SELECT * FROM History WHERE ActionID = 400").Count(Function(r) Convert.ToString(r("CardID")).Trim = "7301") = 2))
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub PicoAndJGivenAHostNameLetTheDeviceGoAndConnectOnceItIsAnAddress()
        For Each type As String In {"100", "110"}
            Dim c = F.Controllers.Add(type)
            Dim d = F.AddDevice(type, c.Port)
            d.Controller = c
            F.Execute("UPDATE Networks SET IP = 'localhost' WHERE Name = @p0", d.Name)
            F.Send("102|" & d.ID & "|||HIGH")
            Threading.Thread.Sleep(1000)
            F.Execute("UPDATE Networks SET IP = '127.0.0.1' WHERE Name = @p0", d.Name)
            ' Each poll sends 102 again; the condition holds only once that returns "" and the
            ' state query answers "TRUE".
            Assert.True(WaitFor(Function() F.Send("102|" & d.ID & "|||HIGH") = "" AndAlso F.Send("133|" & d.ID) = "TRUE"), type)
            F.Retire(d)
        Next
    End Sub

    <Fact>
    Public Sub WrongVersionLineEndsTheConnection()
        Dim c = F.Controllers.Add("160")
        ' The device row says type "150" while the controller is a "160", so the version check
        ' refuses it.
        Dim d = F.AddDevice("150", c.Port)
        d.Controller = c
        F.Send("102|" & d.ID & "|||HIGH")
        Assert.True(WaitFor(Function() F.Logged(698, "Message", "4 door MelvezaOne with a 8 door driver")))
        Assert.True(WaitFor(Function() c.ConnectionCount = 0))
        F.Retire(d)
    End Sub

    <Fact>
    Public Sub SilentControllerIsDroppedAfterTheReadTimeout()
        Dim c = F.Controllers.Add("150")
        ' The controller receives F000 but never answers; the fixture's read timeout decides when
        ' the link is dropped.
        c.Silent = True
        Dim d = F.AddDevice("150", c.Port)
        d.Controller = c
        F.Send("102|" & d.ID & "|||HIGH")
        Assert.True(WaitFor(Function() c.ReceivedSoFar().Contains("F000")))
        Assert.True(WaitFor(Function() c.ConnectionCount = 0))
        Assert.Equal("FALSE", F.Send("133|" & d.ID))
        ' No action 999 for its channel shows the connection was never counted as made.
        Assert.False(F.Logged(999, "Location", "127.0.0.1:" & c.Port))
        F.Retire(d)
    End Sub
End Class
