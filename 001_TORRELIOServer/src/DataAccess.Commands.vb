Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO

''' <summary>
''' The service side of the client's data commands (codes 500-615): one method per code, named as
''' the client's ServerDataAccess method, and the dispatch the listener calls. Members the service
''' already uses itself (Log, RetrieveCustomDataset, the door and device lookups, SendEmail) live in
''' DataAccess.vb and are answered from here.
''' </summary>
Partial Public Class DataAccess

    Private Shared ReadOnly CardholderFieldNames As String() = {"FirstName", "LastName", "Initial", "Address1", "Address2", "City", "State", "Country", "Zip", "Phone1", "Phone2", "PhoneCell", "Company", "Position", "Department", "Fax", "Email", "Web", "Data1", "Data2", "Data3", "Data4", "Data5", "Data6", "Data7", "Data8", "Data9", "Data10", "Data11", "Data12", "Data13", "Data14", "Notes"}

    ''' <summary>
    ''' Answers one data command. fields(0) is the first field after the code; missing trailing fields read as "".
    ''' The reply is the text the client parses: "True"/"False", numbers, trimmed text or schema|xml.
    ''' </summary>
    Public Function AnswerDataCommand(code As String, fields() As String) As String
        ' A Nothing array becomes an empty one, so every f(i) below reads "" instead of throwing.
        If fields Is Nothing Then fields = New String() {}
        ' Handlers read fields as far as f(37), beyond the length that the listener pads to. This
        ' guard returns "" for any index past the end and for any Nothing entry. For example, with
        ' fields = {"a"}, f(0) is "a" and f(5) is "".
        Dim f = Function(i As Integer) If(i < fields.Length AndAlso fields(i) IsNot Nothing, fields(i), "")
        Try
            Select Case code
                ' Replies "True" or "False" from the stored salted hashes.
                Case "500" : Return LookupEncryptedLogin(f(0), f(1))
                Case "501" : Return LookupAdminID(f(0))
                Case "502" : Return LookupAdminFirstName(f(0))
                Case "503" : Return LookupAdminLastName(f(0))
                Case "504"
                    ' f(2) goes through CmdInt, so text that is not a number is logged as 0 rather
                    ' than failing the command.
                    Log(f(0), f(1), CmdInt(f(2)), f(3), f(4), f(5), f(6), f(7), f(8), f(9), f(10), f(11), f(12), f(13), f(14), f(15))
                    Return ""
                Case "505" : Return NumberOfAccessLevels()
                ' The client's query text f(0) and table name f(1) are run as given, and the
                ' filled dataset is sent back as schema|xml.
                Case "506" : Return CmdDatasetReply(RetrieveCustomDataset(f(0), f(1)))
                Case "507" : Return AddAccessLevelToDatabase(f(0))
                Case "508" : AddAccessLevelRowToMatrix(f(0), f(1), f(2), f(3), f(4)) : Return ""
                Case "509" : Return AddDeviceToDatabase(f(0), f(1), f(2), f(3), f(4))
                Case "510" : Return LookupIPByDeviceID(f(0))
                Case "511" : SetClientStatus(f(0)) : Return ""
                Case "512"
                    ' f(0) must match the exact month/day/year 12-hour AM/PM pattern. Any other
                    ' shape makes ParseExact throw, and the catch below logs and answers "".
                    Log(DateTime.ParseExact(f(0), "MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture), f(1), f(2), CmdInt(f(3)), f(4), f(5), f(6), f(7), f(8), f(9), f(10), f(11), f(12), f(13), f(14), f(15), f(16))
                    Return ""
                Case "513" : AddEventHolidayToDatabase(f(0), f(1), f(2)) : Return ""
                Case "514" : AddRecurringHolidayToDatabase(f(0), f(1), f(2), f(3), f(4), f(5), f(6)) : Return ""
                Case "515" : AddScheduleToDatabase(f(0), f(1)) : Return ""
                Case "516" : Return SyncInterval()
                Case "517" : Return RetrieveEntireCardholdersDataset()
                Case "518" : Return FieldName(f(0))
                Case "519"
                    ' values(32) declares 33 slots, 0 to 32, one per CardholderFieldNames entry.
                    ' Each slot is percent-decoded because the client sends '%' and '|' encoded.
                    Dim values(32) As String
                    For i As Integer = 0 To 32
                        values(i) = Uri.UnescapeDataString(f(i))
                    Next
                    ' f(33) is the admin flag and f(34) the login, which is decoded like the text
                    ' fields. The password hex in f(35) is passed undecoded, followed by the
                    ' update-password flag in f(36) and the row ID in f(37).
                    UpdateCardholderInformation(values, f(33), Uri.UnescapeDataString(f(34)), f(35), f(36), f(37))
                    Return ""
                Case "520" : AddCardDatasetToDatabase(f(0), f(1), f(2)) : Return ""
                Case "521"
                    Dim values(32) As String
                    For i As Integer = 0 To 32
                        values(i) = Uri.UnescapeDataString(f(i))
                    Next
                    ' Same layout as 519 without the update flag and the ID; the reply is the new
                    ' cardholder ID.
                    Return AddCardholderToDatabase(values, f(33), Uri.UnescapeDataString(f(34)), f(35))
                ' Accepted and answered with "" without touching the database.
                Case "522" : Return ""
                Case "523" : SaveCardholderImage(f(0), f(1)) : Return ""
                Case "524" : Return LookupCardActivationDate(f(0))
                Case "525" : CardholdersLastChangeStamp() : Return ""
                Case "526" : DatabaseLastChangeStamp() : Return ""
                Case "527" : DeleteAllCardsWithCertainCardholderID(f(0)) : Return ""
                Case "528" : DeleteCardholderByID(f(0), f(1), f(2)) : Return ""
                Case "529" : Return NumberOfAdmins()
                Case "530" : Return IsCardholderAdmin(f(0))
                Case "531" : Return CheckForAdminLogin(f(0), f(1))
                Case "532" : Return CheckForCardID(f(0))
                Case "533" : Return FillCardLevels(f(0))
                Case "534" : Return LongestCardLength()
                Case "535" : Return LoadCardholderImage(f(0))
                Case "536" : Return RetrieveAccessLevelName(f(0))
                Case "537" : MoveCardToNewUser(f(0), f(1)) : Return ""
                Case "538" : Return AddCard(f(0), f(1), f(2), f(3), f(4))
                Case "539" : Return PurgeInterval()
                Case "540" : ChangePurgeInterval(f(0)) : Return ""
                Case "541" : Return LookupUnlockDelayForDoor(f(0))
                Case "542" : Return LookupDeviceIDByDoorID(f(0))
                Case "543" : Return LookupDeviceTypeByDeviceID(f(0))
                Case "544" : Return GetDoorReswipeInterval(f(0))
                Case "545" : RenameDoor(f(0), f(1)) : Return ""
                Case "546" : SetUnlockDelay(f(0), f(1)) : Return ""
                Case "547" : ChangeUnlockSchedule(f(0), f(1)) : Return ""
                Case "548" : SetDoorReswipeInterval(f(0), f(1)) : Return ""
                Case "549" : Return LookupScheduleName(f(0))
                Case "550" : DeleteAccessLevelMatrixEntries(f(0)) : Return ""
                Case "551" : RenameAccessLevel(f(0), f(1)) : Return ""
                Case "552" : UpdateSchedule(f(0), f(1), f(2)) : Return ""
                Case "553" : RenameScheduleNameInAccessLevelMatrix(f(0), f(1)) : Return ""
                Case "554" : Return SMTPServerSetting("ServerName")
                Case "555" : Return SMTPServerSetting("UserName")
                Case "556" : Return SMTPServerSetting("Password")
                Case "557" : Return SMTPServerSetting("RequiresAuthentication")
                Case "558" : Return SMTPServerSetting("Port")
                Case "559" : Return SMTPServerSetting("EnableSSL")
                Case "560" : Return SMTPServerSetting("EmailFrom")
                Case "561" : Return SendEmail(f(0), f(1), f(2), f(3), f(4))
                Case "562" : SaveSMTPServerInformation(f(0), f(1), f(2), f(3), f(4), f(5), f(6)) : Return ""
                Case "563" : ChangeNetworkEncryptionPassword(f(0), f(1)) : Return ""
                Case "564" : Return LookupNetworkIDByDeviceID(f(0))
                Case "565" : Return LookupDeviceNameByDeviceID(f(0))
                Case "566" : ChangeNetworkIP(f(0), f(1)) : Return ""
                Case "567" : ChangeNetworkPort(f(0), f(1)) : Return ""
                Case "568" : ChangeDeviceName(f(0), f(1)) : Return ""
                Case "569" : AddCardholderEmailTrigger(f(0), f(1), f(2), f(3)) : Return ""
                Case "570" : AddCardIDEmailTrigger(f(0), f(1), f(2), f(3)) : Return ""
                Case "571" : Return NumberOfCards()
                Case "573" : DeleteCardholderEmailAlertByID(f(0)) : Return ""
                Case "574" : DeleteCardsEmailAlertByID(f(0)) : Return ""
                Case "575" : Return LookupCardholderName(f(0))
                Case "576" : Return LookupCardholderPhone1(f(0))
                Case "577" : Return LookupCardholderPhone2(f(0))
                Case "578" : Return LookupCardholderCell(f(0))
                Case "579" : Return LookupCardholderEmail(f(0))
                Case "580" : ManualPurgeHistory(f(0), f(1)) : Return ""
                Case "581" : Return AddCardWithExpiration(f(0), f(1), f(2), f(3), f(4), f(5))
                Case "582" : Return PurgeTime()
                Case "583" : ChangePurgeTime(f(0)) : Return ""
                Case "584" : SetFieldName(f(0), f(1)) : Return ""
                Case "585" : Return ExecuteScalar(f(0))
                Case "586" : Return LookupCardStatus(f(0))
                Case "587" : Return ReturnAccessLevelNameByCardID(f(0))
                ' Boolean result turned into the text the client parses.
                Case "588" : Return CardExpires(f(0)).ToString()
                Case "589" : Return LookupCardExpirationDate(f(0))
                Case "590" : Return LookupPortByDeviceID(f(0))
                Case "591" : Return NumberOfDoorsByDeviceID(f(0))
                ' The door index arrives as text; CmdInt makes anything non-numeric index 0.
                Case "592" : Return RetrieveDoorName(f(0), CmdInt(f(1)))
                Case "593" : Return RetrieveDoorID(f(0), CmdInt(f(1)))
                Case "594" : DeleteAdminByID(f(0), f(1), f(2)) : Return ""
                Case "595" : HardwareLastChangeStamp() : Return ""
                Case "596" : DeleteCard(f(0)) : Return ""
                Case "597" : DeleteEventHoliday(f(0)) : Return ""
                Case "598" : DeleteSchedule(f(0)) : Return ""
                Case "599" : DeleteRecurringHoliday(f(0)) : Return ""
                Case "600" : DeleteAccessLevel(f(0), f(1), f(2), f(3)) : Return ""
                Case "601" : Return LookupDoorNameByDoorID(f(0))
                Case "602" : Return LookupDoorNumberByDoorID(f(0))
                Case "603" : DeleteDeviceByDeviceID(f(0), f(1)) : Return ""
                Case "604" : DeleteNetworkByID(f(0), f(1)) : Return ""
                Case "605" : AccessLevelLastChangeStamp() : Return ""
                Case "606" : Return LookupNetworkTypeByDeviceID(f(0))
                Case "607" : ChangeDeviceEnabledStatus(f(0), f(1)) : Return ""
                ' Boolean.ToString gives "True" or "False".
                Case "608" : Return LookupEnableStatusByDeviceID(f(0)).ToString()
                Case "609" : Return CmdLastChange("CardholdersLastChange")
                Case "610" : Return CmdLastChange("HardwareLastChange")
                Case "611" : Return CmdLastChange("AccessLevelLastChange")
                Case "612" : Return CmdLastChange("SchedulesLastChange")
                Case "613" : Return CmdLastChange("EventHolidaysLastChange")
                Case "614" : Return CmdLastChange("RecurringLastChange")
                Case "615" : ChangeSyncInterval(f(0)) : Return ""
                ' Any other code the listener forwards, such as 572 or a code outside 500-615 that
                ' starts with 5 or 6, gets "".
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            ' Every handler failure ends here. The code and exception message are logged, and the
            ' reply is "", the same as a lookup that found nothing.
            Log("Data command " & code & " failed: " & ex.Message, "FAIL", 0, "", "", "", "", "", "", "", "", "", Environment.MachineName, "", "", "")
            Return ""
        End Try
    End Function

    '500: True when the password matches the stored salted hash of an administrator with this login.
    Public Function LookupEncryptedLogin(account As String, password As String) As String
        ' Compares the plain password against each stored hash via Cryptography.ComparePasswords.
        Dim crypt As New Cryptography
        Using ds = CmdFill("SELECT AdminPassword FROM Cardholders WHERE AdminLogin = @p0 AND AdminBoolean = 1", "Cardholders", account)
            For Each row As DataRow In ds.Tables("Cardholders").Rows
                ' Only a non-NULL AdminPassword of exactly 36 bytes, the length CmdHexBytes
                ' expects from the client, is compared. Rows with any other length are skipped.
                If Not IsDBNull(row("AdminPassword")) AndAlso CType(row("AdminPassword"), Byte()).Length = 36 Then
                    ' Several admin rows may share a login; the first one whose hash matches wins.
                    If crypt.ComparePasswords(CType(row("AdminPassword"), Byte()), password) Then Return "True"
                End If
            Next
        End Using
        ' Reached when no admin row has this login or no stored hash matches.
        Return "False"
    End Function

    '501
    Public Function LookupAdminID(account As String) As String
        ' CmdText gives "" when no admin row matches, and that is mapped to the "FAILURE" the
        ' client checks for.
        Dim id As String = CmdText("SELECT ID FROM Cardholders WHERE AdminLogin = @p0 AND AdminBoolean = 1", account)
        If id = "" Then Return "FAILURE"
        Return id
    End Function

    '505
    Public Function NumberOfAccessLevels() As String
        Return CmdText("SELECT COUNT(*) FROM AccessLevels")
    End Function

    '507
    Public Function AddAccessLevelToDatabase(accessLevelName As String) As String
        ' The new ID comes back through the procedure's OUTPUT parameter. A NULL output becomes ""
        ' in the reply.
        Dim id As Object = CmdProcedure("AddAccessLevel", accessLevelName)
        ' Stamped so that clients polling 611 see a newer AccessLevelLastChange and reload.
        CmdStamp("AccessLevelLastChange")
        Return Convert.ToString(id)
    End Function

    '508
    Public Sub AddAccessLevelRowToMatrix(accessLevelID As String, doorID As String, doorName As String, scheduleID As String, scheduleName As String)
        ' IDs are bound as text here rather than through CmdID, and no stamp is written.
        CmdExecute("INSERT INTO AccessLevelMatrix (AccessLevelID, DoorID, DoorName, ScheduleID, ScheduleName) VALUES (@p0, @p1, @p2, @p3, @p4)", accessLevelID, doorID, doorName, scheduleID, scheduleName)
    End Sub

    '509: the network row, the device (enabled) and its doors; the reply is the new DeviceID.
    Public Function AddDeviceToDatabase(deviceName As String, deviceType As String, ip As String, port As String, encryptionPassword As String) As String
        ' Type '0' is the TCP/IP network the client's device tree and search list read.
        Dim networkID As Object = CmdProcedure("AddNetwork", deviceName, "0", ip, port, "", "", "", "")
        ' The network ID from the previous call links the device to its network row. The remaining
        ' inputs are passed positionally in the procedure's declared order.
        Dim deviceID As Object = CmdProcedure("AddDevice", deviceName, deviceType, Convert.ToString(networkID), "NA", "", "", encryptionPassword)
        ' CmdID turns the OUTPUT value into a Long. If the procedure gave no ID, the NULL matches
        ' no row and nothing is enabled.
        CmdExecute("UPDATE Devices SET Enabled = 1 WHERE DeviceID = @p0", CmdID(deviceID))
        ' Stays 0 for a device type not listed below, so no door rows are created for it.
        Dim doors As Integer
        Select Case deviceType.Trim
            Case "150" : doors = 8
            Case "160" : doors = 4
            Case "8" : doors = 2
            Case "100", "110" : doors = 1
        End Select
        For i As Integer = 0 To doors - 1
            ' Door numbers are zero-based while names count from one. For example, type 160 gives
            ' DoorNumber "0".."3" named "Door 1".."Door 4", and SetAllDoors relies on the type 8
            ' doors being numbered "0" and "1".
            CmdProcedure("AddDoor", "CARD", "Door " & (i + 1).ToString, "", "", "", "", i.ToString, "5", CmdID(deviceID))
        Next
        ' One stamp after the network, device and all doors have been written.
        CmdStamp("HardwareLastChange")
        Return Convert.ToString(deviceID)
    End Function

    '513
    Public Sub AddEventHolidayToDatabase(holidayName As String, startDate As String, endDate As String)
        ' Both dates are parsed before the insert runs, so a badly shaped date throws and nothing
        ' is stored.
        CmdExecute("INSERT INTO EventHolidays (Name, StartDate, EndDate) VALUES (@p0, @p1, @p2)", holidayName,
                   DateTime.ParseExact(startDate, "MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture),
                   DateTime.ParseExact(endDate, "MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture))
        CmdStamp("EventHolidaysLastChange")
    End Sub

    '514
    Public Sub AddRecurringHolidayToDatabase(name As String, startMonth As String, startDate As String, startTime As String, endMonth As String, endDate As String, endTime As String)
        ' The month, date and time parts are stored as the client's text, without parsing.
        CmdExecute("INSERT INTO RecurringHolidays (Name, StartMonth, StartDate, StartTime, EndMonth, EndDate, EndTime) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", name, startMonth, startDate, startTime, endMonth, endDate, endTime)
        CmdStamp("RecurringLastChange")
    End Sub

    '515: the client's one-row Schedules dataset; ScheduleID is the identity and is left to the database.
    Public Sub AddScheduleToDatabase(schema As String, xml As String)
        ' Only the first row of the Schedules table is inserted. An empty table throws, and the
        ' dispatcher's catch logs it.
        Dim row As DataRow = CmdReadDataset(schema, xml).Tables("Schedules").Rows(0)
        ' 81 names in a fixed order. Each value below is added at the same position, so @p{n}
        ' always lines up with columns(n).
        Dim columns = CmdScheduleColumns()
        Dim names As New List(Of String)
        Dim values As New List(Of Object)
        For Each c In columns
            names.Add("@p" & values.Count.ToString)
            values.Add(CmdScheduleValue(row, c))
        Next
        ' Builds INSERT INTO Schedules (ScheduleName, Interval1Start, ...) VALUES (@p0, @p1, ...),
        ' with placeholders numbered by position.
        CmdExecute("INSERT INTO Schedules (" & String.Join(", ", columns) & ") VALUES (" & String.Join(", ", names) & ")", values.ToArray)
        CmdStamp("SchedulesLastChange")
    End Sub

    '516
    Public Function SyncInterval() As String
        Return CmdParameterValue("SyncInterval")
    End Function

    '517: with the FullName ("Last, First") the client's name box shows.
    Public Function RetrieveEntireCardholdersDataset() As String
        ' RTRIM drops the padding of fixed-width name columns, so FullName reads "Last, First"
        ' without inner spaces.
        Return CmdDatasetReply(CmdFill("SELECT *, RTRIM(LastName) + ', ' + RTRIM(FirstName) AS FullName FROM Cardholders", "Cardholders"))
    End Function

    '518
    Public Function FieldName(field As String) As String
        ' Custom field captions are stored as DatabaseParameters rows keyed by the field, the same
        ' rows SetFieldName writes.
        Return CmdParameterValue(field)
    End Function

    '519: the 33 text fields in CardholderFieldNames order, then the admin fields and the row ID.
    ' The text fields and the login come with '%' and '|' as %25 and %7C, decoded in AnswerDataCommand.
    Public Sub UpdateCardholderInformation(values() As String, adminBoolean As String, adminLogin As String, adminPassword As String, updateAdminPassword As String, id As String)
        ' SET clauses and arguments grow in step, so each clause's placeholder number equals its
        ' argument's index.
        Dim sets As New List(Of String)
        Dim args As New List(Of Object)
        For i As Integer = 0 To CardholderFieldNames.Length - 1
            sets.Add(CardholderFieldNames(i) & " = @p" & i.ToString)
            args.Add(values(i))
        Next
        ' @p33 and @p34 follow directly after the 33 text fields at @p0..@p32.
        sets.Add("AdminBoolean = @p33")
        args.Add(CmdBool(adminBoolean))
        sets.Add("AdminLogin = @p34")
        args.Add(adminLogin)
        ' The stored hash is replaced only when the client sets the update flag. Otherwise the
        ' existing password is kept and the placeholder is not used.
        If CmdBool(updateAdminPassword) Then
            sets.Add("AdminPassword = @p" & args.Count.ToString)
            args.Add(CmdHexBytes(adminPassword))
        End If
        ' The ID takes the next free number: @p35 when the password was skipped, @p36 when it was
        ' added.
        Dim idName As String = "@p" & args.Count.ToString
        ' A non-numeric ID becomes NULL, so the WHERE matches no row and nothing changes.
        args.Add(CmdID(id))
        CmdExecute("UPDATE Cardholders SET " & String.Join(", ", sets) & " WHERE ID = " & idName, args.ToArray)
        CmdStamp("CardholdersLastChange")
    End Sub

    '520: the cardholder's cards from the client's Cards dataset, expiration dates read in the row's culture.
    Public Sub AddCardDatasetToDatabase(schema As String, xml As String, cardholderID As String)
        ' One INSERT per row of the client's Cards table, all for the given cardholder.
        For Each row As DataRow In CmdReadDataset(schema, xml).Tables("Cards").Rows
            Dim culture As CultureInfo = CultureInfo.InvariantCulture
            ' A DateCulture column is optional. An unknown culture name throws, which stops this
            ' and the later rows while earlier inserts stay.
            If row.Table.Columns.Contains("DateCulture") AndAlso Convert.ToString(row("DateCulture")).Trim <> "" Then
                culture = New CultureInfo(Convert.ToString(row("DateCulture")).Trim)
            End If
            ' Rows the client loaded from 533 hold the date in its invariant table format instead.
            Dim expiration As Object = DBNull.Value
            Dim expirationDate As DateTime
            ' The date is tried first in the row's culture, then in the invariant culture. When
            ' both fail, ExpirationDate is stored as NULL.
            If DateTime.TryParse(Convert.ToString(row("ExpirationDate")).Trim, culture, DateTimeStyles.None, expirationDate) OrElse
               DateTime.TryParse(Convert.ToString(row("ExpirationDate")).Trim, CultureInfo.InvariantCulture, DateTimeStyles.None, expirationDate) Then
                expiration = expirationDate
            End If
            ' CreationDate is the server's current time, not a value from the client.
            CmdExecute("INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, ExpirationDate, PanicModeSetCard, PanicModeResetCard) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                       Convert.ToString(row("CardID")).Trim, cardholderID, Convert.ToString(row("AccessLevel")).Trim, DateTime.Now, Convert.ToString(row("Status")).Trim,
                       CmdBool(row("CardExpires")), expiration, CmdBool(row("PanicModeSetCard")), CmdBool(row("PanicModeResetCard")))
        Next
    End Sub

    '521: through the AddCardholder procedure; the reply is the new ID.
    Public Function AddCardholderToDatabase(values() As String, adminBoolean As String, adminLogin As String, adminPassword As String) As String
        ' The 33 text values come first, then the login, the password bytes, the admin flag and a
        ' fixed False. CmdProcedure binds them positionally, so this order must match
        ' AddCardholder's declared inputs.
        Dim args As New List(Of Object)(values)
        args.Add(adminLogin)
        args.Add(CmdHexBytes(adminPassword))
        args.Add(CmdBool(adminBoolean))
        args.Add(False)
        Dim id As Object = CmdProcedure("AddCardholder", args.ToArray)
        CmdStamp("CardholdersLastChange")
        Return Convert.ToString(id)
    End Function

    '523
    Public Sub SaveCardholderImage(cardholderID As String, base64Image As String)
        ' Base64 text is decoded to the photo bytes; text that is not valid base64 throws before
        ' any update. PhotoBoolean is set together with the photo.
        CmdExecute("UPDATE Cardholders SET Photo = @p0, PhotoBoolean = 1 WHERE ID = @p1", Convert.FromBase64String(base64Image), CmdID(cardholderID))
    End Sub

    '524
    Public Function LookupCardActivationDate(cardNumber As String) As String
        ' CmdText formats the date in the server's current culture; a missing card gives "".
        Return CmdText("SELECT CreationDate FROM Cards WHERE CardID = @p0", cardNumber)
    End Function

    '525
    Public Sub CardholdersLastChangeStamp()
        CmdStamp("CardholdersLastChange")
    End Sub

    '526
    Public Sub DatabaseLastChangeStamp()
        CmdStamp("DatabaseLastChange")
    End Sub

    '527
    Public Sub DeleteAllCardsWithCertainCardholderID(cardholderID As String)
        CmdExecute("DELETE FROM Cards WHERE CardholderID = @p0", cardholderID)
    End Sub

    '528
    Public Sub DeleteCardholderByID(id As String, name As String, adminID As String)
        ' Dependent rows go first: cards and e-mail alerts matched by CardholderID as text, then
        ' the cardholder row by numeric ID.
        CmdExecute("DELETE FROM Cards WHERE CardholderID = @p0", id)
        CmdExecute("DELETE FROM EmailAlertsCardholders WHERE CardholderID = @p0", id)
        CmdExecute("DELETE FROM Cardholders WHERE ID = @p0", CmdID(id))
        ' The deleted name and ID are logged with the acting admin, then clients are told
        ' cardholders changed.
        Log("Cardholder deleted: " & name, "MESSAGE", 0, "", "", "", "", "", "", name, "", "", Environment.MachineName, id, "", adminID)
        CmdStamp("CardholdersLastChange")
    End Sub

    '529
    Public Function NumberOfAdmins() As String
        ' Admins are the rows whose AdminBoolean bit is 1.
        Return CmdText("SELECT COUNT(*) FROM Cardholders WHERE AdminBoolean = 1")
    End Function

    '530
    Public Function IsCardholderAdmin(id As String) As String
        ' A missing row gives Nothing from CmdScalar, which CmdBool reads as False.
        Return CmdBool(CmdScalar("SELECT AdminBoolean FROM Cardholders WHERE ID = @p0", CmdID(id))).ToString
    End Function

    '531: True when another cardholder already uses this login.
    Public Function CheckForAdminLogin(adminLogin As String, cardholderID As String) As String
        Using ds = CmdFill("SELECT ID FROM Cardholders WHERE AdminLogin = @p0", "Cardholders", adminLogin)
            ' IDs are compared as text with the trimmed cardholderID. If the login belongs only to
            ' ID 7 and cardholderID is "7", the reply is False. If IDs 7 and 9 use it, the reply
            ' is True. An empty cardholderID treats any existing use as taken.
            Return ds.Tables("Cardholders").Rows.Cast(Of DataRow).Any(Function(r) Convert.ToString(r("ID")) <> cardholderID.Trim).ToString
        End Using
    End Function

    '532
    Public Function CheckForCardID(cardID As String) As String
        ' COUNT(*) comes back as an Integer, so the cast cannot fail.
        Return (CInt(CmdScalar("SELECT COUNT(*) FROM Cards WHERE CardID = @p0", cardID)) > 0).ToString
    End Function

    '533
    Public Function FillCardLevels(cardholderID As String) As String
        Return CmdDatasetReply(CmdFill("SELECT * FROM Cards WHERE CardholderID = @p0", "Cards", cardholderID))
    End Function

    '534
    Public Function LongestCardLength() As String
        Using ds = CmdFill("SELECT CardID FROM Cards", "Cards")
            ' Card IDs are trimmed before measuring. DefaultIfEmpty(0) makes an empty Cards table
            ' reply "0" instead of throwing from Max.
            Return ds.Tables("Cards").Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r("CardID")).Trim.Length).DefaultIfEmpty(0).Max.ToString
        End Using
    End Function

    '535
    Public Function LoadCardholderImage(cardholderID As String) As String
        ' The ID is numeric via CmdID, so non-numeric text reads as no row.
        Dim photo As Object = CmdScalar("SELECT Photo FROM Cardholders WHERE ID = @p0", CmdID(cardholderID))
        ' A missing cardholder and a NULL photo both reply "".
        If photo Is Nothing OrElse IsDBNull(photo) Then Return ""
        Return Convert.ToBase64String(CType(photo, Byte()))
    End Function

    '536
    Public Function RetrieveAccessLevelName(accessLevelID As String) As String
        ' The access level ID must be numeric; otherwise the reply is "".
        Return CmdText("SELECT AccessLevelName FROM AccessLevels WHERE ID = @p0", CmdID(accessLevelID))
    End Function

    '537
    Public Sub MoveCardToNewUser(cardID As String, cardholderID As String)
        ' Cards are moved by CardID and no change stamp is written.
        CmdExecute("UPDATE Cards SET CardholderID = @p0 WHERE CardID = @p1", cardholderID, cardID)
    End Sub

    '538: False when the card exists and may not be overwritten.
    Public Function AddCard(cardID As String, cardholderID As String, accessLevel As String, status As String, overWrite As String) As String
        ' An existing CardID is either refused, giving "False", or updated in place, depending on
        ' the overwrite flag.
        If CInt(CmdScalar("SELECT COUNT(*) FROM Cards WHERE CardID = @p0", cardID)) > 0 Then
            If Not CmdBool(overWrite) Then Return "False"
            ' An overwrite changes only holder, level and status; the creation date and expiry
            ' fields stay as they were.
            CmdExecute("UPDATE Cards SET CardholderID = @p0, AccessLevel = @p1, Status = @p2 WHERE CardID = @p3", cardholderID, accessLevel, status, cardID)
        Else
            ' New cards start with CardExpires and both panic flags 0 and CreationDate set to the
            ' server time.
            CmdExecute("INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, PanicModeSetCard, PanicModeResetCard) VALUES (@p0, @p1, @p2, @p3, @p4, 0, 0, 0)", cardID, cardholderID, accessLevel, DateTime.Now, status)
        End If
        ' "True" for both a new card and an overwritten one.
        Return "True"
    End Function

    '539
    Public Function PurgeInterval() As String
        Return CmdParameterValue("PurgeInterval")
    End Function

    '540
    Public Sub ChangePurgeInterval(purgeInt As String)
        ' Writes the Value column, not the Timestamp column that CmdStamp uses.
        CmdExecute("UPDATE DatabaseParameters SET Value = @p0 WHERE Parameter = 'PurgeInterval'", purgeInt)
    End Sub

    '545
    Public Sub RenameDoor(doorName As String, id As String)
        ' A rename is a hardware change, so the hardware stamp moves.
        CmdExecute("UPDATE Doors SET DoorName = @p0 WHERE DoorID = @p1", doorName, CmdID(id))
        CmdStamp("HardwareLastChange")
    End Sub

    '546
    Public Sub SetUnlockDelay(doorID As String, unlockDelay As String)
        ' No stamp is written for the delay change.
        CmdExecute("UPDATE Doors SET UnlockDelay = @p0 WHERE DoorID = @p1", unlockDelay, CmdID(doorID))
    End Sub

    '547: one UnlockSchedules row per door, DoorIndex being the door's number on its device.
    Public Sub ChangeUnlockSchedule(doorID As String, newScheduleID As String)
        ' Delete then insert keeps at most one UnlockSchedules row per door, however often the
        ' command repeats.
        CmdExecute("DELETE FROM UnlockSchedules WHERE DoorID = @p0", doorID)
        ' The door's number is read from its Doors row at the time of the call.
        CmdExecute("INSERT INTO UnlockSchedules (DoorID, DoorIndex, ScheduleID) VALUES (@p0, @p1, @p2)", doorID, LookupDoorNumberByDoorID(doorID), newScheduleID)
    End Sub

    '548
    Public Sub SetDoorReswipeInterval(doorID As String, status As String)
        ' Stored in the door's Property4 column as the client's text, with no stamp.
        CmdExecute("UPDATE Doors SET Property4 = @p0 WHERE DoorID = @p1", status, CmdID(doorID))
    End Sub

    '549
    Public Function LookupScheduleName(scheduleID As String) As String
        ' Schedules are keyed by ScheduleID, so a non-numeric ID replies "".
        Return CmdText("SELECT ScheduleName FROM Schedules WHERE ScheduleID = @p0", CmdID(scheduleID))
    End Function

    '550
    Public Sub DeleteAccessLevelMatrixEntries(accessLevelID As String)
        ' All matrix rows for the level are removed; the level row itself stays.
        CmdExecute("DELETE FROM AccessLevelMatrix WHERE AccessLevelID = @p0", accessLevelID)
    End Sub

    '551
    Public Sub RenameAccessLevel(accessLevelID As String, newName As String)
        ' Renamed by numeric ID, then stamped for clients polling 611.
        CmdExecute("UPDATE AccessLevels SET AccessLevelName = @p0 WHERE ID = @p1", newName, CmdID(accessLevelID))
        CmdStamp("AccessLevelLastChange")
    End Sub

    '552: the edited row of the client's Schedules dataset, found by its old name.
    Public Sub UpdateSchedule(schema As String, xml As String, oldScheduleName As String)
        ' Only the first row is read. Every listed column, including ScheduleName, is overwritten,
        ' so a rename happens here too.
        Dim row As DataRow = CmdReadDataset(schema, xml).Tables("Schedules").Rows(0)
        Dim sets As New List(Of String)
        Dim values As New List(Of Object)
        For Each c In CmdScheduleColumns()
            sets.Add(c & " = @p" & values.Count.ToString)
            values.Add(CmdScheduleValue(row, c))
        Next
        ' After the 81 schedule columns this placeholder is @p81, matched against the name the row
        ' had before editing.
        Dim oldName As String = "@p" & values.Count.ToString
        values.Add(oldScheduleName)
        CmdExecute("UPDATE Schedules SET " & String.Join(", ", sets) & " WHERE ScheduleName = " & oldName, values.ToArray)
        CmdStamp("SchedulesLastChange")
    End Sub

    '553
    Public Sub RenameScheduleNameInAccessLevelMatrix(oldName As String, newName As String)
        ' Access level matrix rows carry the schedule name as text, so a schedule rename is
        ' applied here separately.
        CmdExecute("UPDATE AccessLevelMatrix SET ScheduleName = @p0 WHERE ScheduleName = @p1", newName, oldName)
    End Sub

    '554-560: one column of the SMTP server row; the bit columns as "True"/"False".
    Public Function SMTPServerSetting(column As String) As String
        ' The column name is put into the SQL text. The dispatcher calls this only with the seven
        ' fixed names of 554-560.
        Dim value As Object = CmdScalar("SELECT TOP 1 " & column & " FROM SMTPServerConfig")
        If value Is Nothing OrElse IsDBNull(value) Then
            ' An empty table or NULL value gives "False" for the two bit columns, so the client
            ' always gets a parseable flag, and "" for the others.
            If column = "RequiresAuthentication" OrElse column = "EnableSSL" Then Return "False"
            Return ""
        End If
        If TypeOf value Is Boolean Then Return value.ToString
        Return Convert.ToString(value).Trim
    End Function

    '562
    Public Sub SaveSMTPServerInformation(serverName As String, requiresAuthentication As String, username As String, password As String, port As String, enableSSL As String, emailFrom As String)
        ' There is no WHERE, so every SMTPServerConfig row is set. The reader takes the TOP 1 row.
        CmdExecute("UPDATE SMTPServerConfig SET ServerName = @p0, RequiresAuthentication = @p1, UserName = @p2, Password = @p3, Port = @p4, EnableSSL = @p5, EmailFrom = @p6",
                   serverName, CmdBool(requiresAuthentication), username, password, port, CmdBool(enableSSL), emailFrom)
    End Sub

    '563
    Public Sub ChangeNetworkEncryptionPassword(deviceID As String, newPassword As String)
        ' The device's encryption password is stored in its Property4 column, matched by numeric
        ' DeviceID.
        CmdExecute("UPDATE Devices SET Property4 = @p0 WHERE DeviceID = @p1", newPassword, CmdID(deviceID))
    End Sub

    '564
    Public Function LookupNetworkIDByDeviceID(deviceID As String) As String
        ' Non-numeric device IDs become NULL and reply "".
        Return CmdText("SELECT NetworkID FROM Devices WHERE DeviceID = @p0", CmdID(deviceID))
    End Function

    '565
    Public Function LookupDeviceNameByDeviceID(deviceID As String) As String
        Return CmdText("SELECT DeviceName FROM Devices WHERE DeviceID = @p0", CmdID(deviceID))
    End Function

    '566
    Public Sub ChangeNetworkIP(networkID As String, ip As String)
        ' Network changes move the hardware stamp so clients reload their device trees.
        CmdExecute("UPDATE Networks SET IP = @p0 WHERE NetworkID = @p1", ip, CmdID(networkID))
        CmdStamp("HardwareLastChange")
    End Sub

    '567
    Public Sub ChangeNetworkPort(networkID As String, port As String)
        CmdExecute("UPDATE Networks SET Port = @p0 WHERE NetworkID = @p1", port, CmdID(networkID))
        CmdStamp("HardwareLastChange")
    End Sub

    '568
    Public Sub ChangeDeviceName(deviceID As String, newName As String)
        CmdExecute("UPDATE Devices SET DeviceName = @p0 WHERE DeviceID = @p1", newName, CmdID(deviceID))
        CmdStamp("HardwareLastChange")
    End Sub

    '569
    Public Sub AddCardholderEmailTrigger(cardholderID As String, email As String, comments As String, adminID As String)
        ' The cardholder ID is bound as text. The acting admin is recorded only in the log entry.
        CmdExecute("INSERT INTO EmailAlertsCardholders (CardholderID, Email, Comments) VALUES (@p0, @p1, @p2)", cardholderID, email, comments)
        Log("E-mail alert added for cardholder " & cardholderID & ": " & email, "MESSAGE", 0, "", "", "", "", "", "", "", "", "", Environment.MachineName, cardholderID, "", adminID)
    End Sub

    '570
    Public Sub AddCardIDEmailTrigger(cardID As String, email As String, comments As String, adminID As String)
        ' Same as 569 but keyed by card number, which goes in the log's card field.
        CmdExecute("INSERT INTO EmailAlertsCards (CardID, Email, Comments) VALUES (@p0, @p1, @p2)", cardID, email, comments)
        Log("E-mail alert added for card " & cardID & ": " & email, "MESSAGE", 0, "", "", "", "", "", cardID, "", "", "", Environment.MachineName, "", "", adminID)
    End Sub

    '571
    Public Function NumberOfCards() As String
        ' Total across all cardholders.
        Return CmdText("SELECT COUNT(*) FROM Cards")
    End Function

    '573
    Public Sub DeleteCardholderEmailAlertByID(alertID As String)
        ' Alerts are deleted by their own numeric AlertID.
        CmdExecute("DELETE FROM EmailAlertsCardholders WHERE AlertID = @p0", CmdID(alertID))
    End Sub

    '574
    Public Sub DeleteCardsEmailAlertByID(alertID As String)
        CmdExecute("DELETE FROM EmailAlertsCards WHERE AlertID = @p0", CmdID(alertID))
    End Sub

    '576-579
    Public Function LookupCardholderPhone1(id As String) As String
        ' Each of 576-579 reads one column of the cardholder row through CmdCardholderColumn.
        Return CmdCardholderColumn("Phone1", id)
    End Function

    Public Function LookupCardholderPhone2(id As String) As String
        Return CmdCardholderColumn("Phone2", id)
    End Function

    Public Function LookupCardholderCell(id As String) As String
        Return CmdCardholderColumn("PhoneCell", id)
    End Function

    Public Function LookupCardholderEmail(id As String) As String
        Return CmdCardholderColumn("Email", id)
    End Function

    '580: the cut-off comes as the client's short date.
    Public Sub ManualPurgeHistory(cutOffDate As String, adminID As String)
        ' Parsed in the server's current culture, so the client's short date must use the same
        ' day/month order as the server.
        Dim cutOff As DateTime = DateTime.Parse(cutOffDate)
        ' Removes every History row older than the cut-off.
        CmdExecute("DELETE FROM History WHERE Timestamp < @p0", cutOff)
        ' The log keeps the date text exactly as the client sent it.
        Log("History purged before " & cutOffDate, "MESSAGE", 0, "", "", "", "", "", "", "", "", "", Environment.MachineName, "", "", adminID)
    End Sub

    '581
    Public Function AddCardWithExpiration(cardID As String, cardholderID As String, accessLevel As String, status As String, expirationDate As String, cardExpires As String) As String
        ' There is no duplicate check here, unlike AddCard. A date Parse cannot read throws before
        ' the insert, and the reply is then "".
        CmdExecute("INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, ExpirationDate, PanicModeSetCard, PanicModeResetCard) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 0, 0)",
                   cardID, cardholderID, accessLevel, DateTime.Now, status, CmdBool(cardExpires), DateTime.Parse(expirationDate))
        ' Reached only when the insert succeeded.
        Return "True"
    End Function

    '582
    Public Function PurgeTime() As String
        Return CmdParameterValue("PurgeTime")
    End Function

    '583
    Public Sub ChangePurgeTime(purgeTime As String)
        CmdExecute("UPDATE DatabaseParameters SET Value = @p0 WHERE Parameter = 'PurgeTime'", purgeTime)
    End Sub

    '584
    Public Sub SetFieldName(field As String, fieldName As String)
        ' The same row that FieldName (518) reads back.
        CmdExecute("UPDATE DatabaseParameters SET Value = @p0 WHERE Parameter = @p1", fieldName, field)
    End Sub

    '585: the client's own SQL, run as given.
    Public Function ExecuteScalar(sql As String) As String
        ' Runs the client's text unchanged; NULL or no row replies "".
        Return Convert.ToString(CmdScalar(sql)).Trim
    End Function

    '586
    Public Function LookupCardStatus(cardNumber As String) As String
        Return CmdText("SELECT Status FROM Cards WHERE CardID = @p0", cardNumber)
    End Function

    '587
    Public Function ReturnAccessLevelNameByCardID(cardNumber As String) As String
        ' Two lookups: the card's AccessLevel text, then its name. A missing card becomes "", then
        ' NULL, then "".
        Return RetrieveAccessLevelName(CmdText("SELECT AccessLevel FROM Cards WHERE CardID = @p0", cardNumber))
    End Function

    '589: exactly MM/dd/yyyy hh:mm tt, as the client parses it.
    Public Function LookupCardExpirationDate(cardNumber As String) As String
        ' Reads the raw value so that it can be formatted in the client's fixed pattern rather
        ' than the server culture.
        Dim value As Object = CmdScalar("SELECT ExpirationDate FROM Cards WHERE CardID = @p0", cardNumber)
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CDate(value).ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
    End Function

    '591
    Public Function NumberOfDoorsByDeviceID(deviceID As String) As String
        ' Counted from the Doors rows, not from the device type.
        Return CmdText("SELECT COUNT(*) FROM Doors WHERE DeviceID = @p0", CmdID(deviceID))
    End Function

    '594
    Public Sub DeleteAdminByID(id As String, name As String, adminID As String)
        ' Only the cardholder row is removed; unlike 528, cards and alerts are left alone.
        CmdExecute("DELETE FROM Cardholders WHERE ID = @p0", CmdID(id))
        Log("Administrator deleted: " & name, "MESSAGE", 0, "", "", "", "", "", "", name, "", "", Environment.MachineName, id, "", adminID)
        CmdStamp("CardholdersLastChange")
    End Sub

    '595
    Public Sub HardwareLastChangeStamp()
        CmdStamp("HardwareLastChange")
    End Sub

    '596: stamped so that the client's trees, which show cards, are rebuilt.
    Public Sub DeleteCard(cardID As String)
        ' Cards are deleted by CardID text.
        CmdExecute("DELETE FROM Cards WHERE CardID = @p0", cardID)
        CmdStamp("CardholdersLastChange")
    End Sub

    '597
    Public Sub DeleteEventHoliday(holidayID As String)
        ' Deleted by numeric ID, then the holiday stamp moves.
        CmdExecute("DELETE FROM EventHolidays WHERE HolidayID = @p0", CmdID(holidayID))
        CmdStamp("EventHolidaysLastChange")
    End Sub

    '598
    Public Sub DeleteSchedule(scheduleID As String)
        CmdExecute("DELETE FROM Schedules WHERE ScheduleID = @p0", CmdID(scheduleID))
        CmdStamp("SchedulesLastChange")
    End Sub

    '599
    Public Sub DeleteRecurringHoliday(holidayID As String)
        CmdExecute("DELETE FROM RecurringHolidays WHERE HolidayID = @p0", CmdID(holidayID))
        CmdStamp("RecurringLastChange")
    End Sub

    '600
    Public Sub DeleteAccessLevel(accessLevelID As String, name As String, adminID As String, machineName As String)
        ' Matrix rows first, then the level itself, then the log entry carrying the machine name
        ' the client sent.
        CmdExecute("DELETE FROM AccessLevelMatrix WHERE AccessLevelID = @p0", accessLevelID)
        CmdExecute("DELETE FROM AccessLevels WHERE ID = @p0", CmdID(accessLevelID))
        Log("Access level deleted: " & name, "MESSAGE", 0, "", "", "", "", "", "", "", "", "", machineName, "", "", adminID)
        CmdStamp("AccessLevelLastChange")
    End Sub

    '604
    Public Sub DeleteNetworkByID(id As String, adminID As String)
        ' Deleted by numeric NetworkID. Devices that point at the network are not touched here.
        CmdExecute("DELETE FROM Networks WHERE NetworkID = @p0", CmdID(id))
        CmdStamp("HardwareLastChange")
    End Sub

    '605
    Public Sub AccessLevelLastChangeStamp()
        CmdStamp("AccessLevelLastChange")
    End Sub

    '607
    Public Sub ChangeDeviceEnabledStatus(deviceID As String, status As String)
        ' The flag text is read by CmdBool, so "1" and "true" both enable and anything else
        ' disables.
        CmdExecute("UPDATE Devices SET Enabled = @p0 WHERE DeviceID = @p1", CmdBool(status), CmdID(deviceID))
        CmdStamp("HardwareLastChange")
    End Sub

    '615
    Public Sub ChangeSyncInterval(syncInterval As String)
        ' Stored as the client's text in the Value column.
        CmdExecute("UPDATE DatabaseParameters SET Value = @p0 WHERE Parameter = 'SyncInterval'", syncInterval)
    End Sub

    '609-614: the stamp as text, to the millisecond, so that any change shows.
    Private Function CmdLastChange(parameter As String) As String
        ' The Timestamp column of the named parameter row, the one CmdStamp writes.
        Dim value As Object = CmdScalar("SELECT Timestamp FROM DatabaseParameters WHERE Parameter = @p0", parameter)
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        ' Millisecond precision, for example "yyyy-MM-dd HH:mm:ss.fff", makes two changes within
        ' the same second still give different text.
        Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Uses local server time. A parameter name with no row updates nothing and raises no error.
    ''' </summary>
    Private Sub CmdStamp(parameter As String)
        CmdExecute("UPDATE DatabaseParameters SET Timestamp = @p0 WHERE Parameter = @p1", DateTime.Now, parameter)
    End Sub

    ''' <summary>
    ''' Value column of a named DatabaseParameters row; a missing row gives "".
    ''' </summary>
    Private Function CmdParameterValue(parameter As String) As String
        Return CmdText("SELECT Value FROM DatabaseParameters WHERE Parameter = @p0", parameter)
    End Function

    ''' <summary>
    ''' The column name is put into the SQL text and comes only from the four fixed lookups above.
    ''' </summary>
    Private Function CmdCardholderColumn(column As String, id As String) As String
        Return CmdText("SELECT " & column & " FROM Cardholders WHERE ID = @p0", CmdID(id))
    End Function

    ''' <summary>
    ''' Schedules columns the client's dataset carries, ScheduleID (identity) left out.
    ''' </summary>
    Private Shared Function CmdScheduleColumns() As List(Of String)
        ' ScheduleName plus, for each interval 1 to 8, Start, End and one flag per weekday and
        ' Hol: 1 + 8 × 10 = 81 names.
        Dim columns As New List(Of String) From {"ScheduleName"}
        For i As Integer = 1 To 8
            columns.Add("Interval" & i.ToString & "Start")
            columns.Add("Interval" & i.ToString & "End")
            For Each d In {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Hol"}
                ' Day flags carry the interval number, for example Mon1, Hol8.
                columns.Add(d & i.ToString)
            Next
        Next
        Return columns
    End Function

    Private Shared Function CmdScheduleValue(row As DataRow, column As String) As Object
        ' A column absent from the client's dataset or NULL in it is written as NULL.
        If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return DBNull.Value
        ' Interval times and the name are stored as trimmed text; every other column is a day
        ' flag.
        If column.StartsWith("Interval") OrElse column = "ScheduleName" Then Return Convert.ToString(row(column)).Trim
        ' Day flags become bits through CmdBool.
        Return CmdBool(row(column))
    End Function

    Private Shared Function CmdReadDataset(schema As String, xml As String) As DataSet
        Dim ds As New DataSet
        ' The schema is loaded first so that ReadXml fills typed columns rather than inferring
        ' them.
        ds.ReadXmlSchema(New StringReader(schema))
        ds.ReadXml(New StringReader(xml))
        Return ds
    End Function

    ''' <summary>
    ''' A dataset as the client splits it: schema|xml, a "|" inside either written as &amp;#124;.
    ''' </summary>
    Private Shared Function CmdDatasetReply(ds As DataSet) As String
        ' The first bare "|" is the split point. A "|" inside a value, such as a name "A|B", is
        ' sent as "A&#124;B".
        Return ds.GetXmlSchema.Replace("|", "&#124;") & "|" & ds.GetXml.Replace("|", "&#124;")
    End Function

    ''' <summary>
    ''' "True"/"1" (any case) as a bit; anything else, DBNull and "" as False.
    ''' </summary>
    Private Shared Function CmdBool(value As Object) As Boolean
        ' DBNull and Nothing are False before any text conversion.
        If value Is Nothing OrElse IsDBNull(value) Then Return False
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim s As String = Convert.ToString(value).Trim
        ' After trimming, "1", "True" and "TRUE" are True; "0", "yes" and "" are False.
        Return s = "1" OrElse String.Equals(s, "True", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A numeric key; text that is not a number gives NULL, which matches no row.
    ''' </summary>
    Private Shared Function CmdID(value As Object) As Object
        Dim id As Long
        ' " 42 " gives 42L. "abc" and "" give DBNull, and an "= NULL" comparison matches no row.
        If Long.TryParse(Convert.ToString(value).Trim, id) Then Return id
        Return DBNull.Value
    End Function

    Private Shared Function CmdInt(value As String) As Integer
        Dim i As Integer
        ' A failed parse leaves i at 0, so "", "x" and overflowing text all give 0.
        Integer.TryParse(value, i)
        Return i
    End Function

    ''' <summary>
    ''' The client's hex text of an admin password (36 bytes), or a binary NULL when it sends none.
    ''' </summary>
    Private Shared Function CmdHexBytes(hex As String) As Object
        ' SqlBinary.Null rather than DBNull so that AddWithValue types the parameter as binary for
        ' the password column.
        If hex.Trim = "" Then Return System.Data.SqlTypes.SqlBinary.Null
        ' Two hex digits per byte; an odd trailing digit is dropped. For example, "0AFF" gives
        ' {10, 255}.
        Dim bytes(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            ' A pair that is not hex makes Convert.ToByte throw.
            bytes(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Return bytes
    End Function

    Private Shared Sub CmdAddParameters(cmd As SqlCommand, args() As Object)
        For i As Integer = 0 To args.Length - 1
            ' Parameters are named by position, so a query's placeholders must be numbered in
            ' argument order. Nothing is bound as DBNull.
            cmd.Parameters.AddWithValue("@p" & i.ToString, If(args(i), DBNull.Value))
        Next
    End Sub

    Private Function CmdExecute(sql As String, ParamArray args() As Object) As Integer
        ' A fresh connection per call, closed by Using even when the command throws.
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            Using cmd As New SqlCommand(sql, sqlConnection1)
                CmdAddParameters(cmd, args)
                sqlConnection1.Open()
                ' The affected row count is returned; callers here ignore it.
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Private Function CmdScalar(sql As String, ParamArray args() As Object) As Object
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            Using cmd As New SqlCommand(sql, sqlConnection1)
                CmdAddParameters(cmd, args)
                sqlConnection1.Open()
                ' ExecuteScalar gives the first column of the first row, or Nothing when there is
                ' no row.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Function CmdText(sql As String, ParamArray args() As Object) As String
        Dim value As Object = CmdScalar(sql, args)
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        ' Numbers and dates are formatted in the server's current culture, then trimmed of
        ' fixed-width padding.
        Return Convert.ToString(value, CultureInfo.CurrentCulture).Trim
    End Function

    Private Function CmdFill(sql As String, tableName As String, ParamArray args() As Object) As DataSet
        Dim ds As New DataSet
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            Using da As New SqlDataAdapter(sql, sqlConnection1)
                CmdAddParameters(da.SelectCommand, args)
                ' Fill opens and closes the connection itself; rows land in a table named
                ' tableName, which callers look up by that name.
                da.Fill(ds, tableName)
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Runs one of the database's Add procedures with its inputs in declared order; returns its OUTPUT id.
    ''' </summary>
    Private Function CmdProcedure(procedure As String, ParamArray args() As Object) As Object
        ' Inputs are bound by position, so args must follow the procedure's declared input order.
        Dim names As New List(Of String)
        For i As Integer = 0 To args.Length - 1
            names.Add("@p" & i.ToString)
        Next
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            ' For two inputs the text becomes "EXEC AddNetwork @p0, @p1, @id OUTPUT", so the
            ' output must be the procedure's last parameter.
            Using cmd As New SqlCommand("EXEC " & procedure & " " & String.Join(", ", names) & ", @id OUTPUT", sqlConnection1)
                CmdAddParameters(cmd, args)
                ' BigInt maps to Long; callers convert the value with Convert.ToString or CmdID.
                Dim id As SqlParameter = cmd.Parameters.Add("@id", SqlDbType.BigInt)
                id.Direction = ParameterDirection.Output
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                ' The output value is read only after ExecuteNonQuery has run. It is DBNull if the
                ' procedure never set it.
                Return id.Value
            End Using
        End Using
    End Function

End Class
