Imports System.Data.SqlClient
Imports System.Net.Mail

''' <summary>
''' Database access for the service. Each call opens and closes its own connection, since
''' instances are used from many threads. Text results are trimmed (the columns are CHAR) and are
''' never Nothing; a value that is missing or cannot be read gives "".
''' </summary>
Partial Public Class DataAccess

    ''' <summary>
    ''' Holds no state of its own, so one instance can be shared; every method builds its connection
    ''' from LoadConnectionString at the moment of the call.
    ''' </summary>
    Public Sub New()
    End Sub

#Region " Helpers "
    ''' <summary>
    ''' First column of the first row as trimmed text; "" when there is no row, the value is NULL
    ''' or the query fails (for example a non-numeric ID compared with a numeric column).
    ''' </summary>
    Private Function LookupValue(ByVal sql As String, ByVal ParamArray parameters() As SqlParameter) As String
        ' Any exception, from opening the connection through the conversion, becomes "", so
        ' callers cannot tell a failed query from a missing row.
        Try
            ' The connection and command are disposed when the block ends, on the early Return
            ' paths as well, so no connection is held between calls.
            Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand(sql, sqlConnection1)
                cmd.Parameters.AddRange(parameters)
                sqlConnection1.Open()
                ' ExecuteScalar gives Nothing when the query returns no row and DBNull.Value when
                ' the first column is NULL; both are turned into "".
                Dim result As Object = cmd.ExecuteScalar()
                If result Is Nothing OrElse result Is DBNull.Value Then Return ""
                ' Trim drops the CHAR padding, so a CHAR(10) value holding AB comes back as "AB"
                ' and not as AB followed by eight spaces.
                Return Convert.ToString(result).Trim
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike LookupValue it catches nothing: a failed open or statement throws to the caller,
    ''' which is why each public writer below wraps its calls in its own Try.
    ''' </summary>
    Private Sub ExecuteCommand(ByVal sql As String, ByVal ParamArray parameters() As SqlParameter)
        Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand(sql, sqlConnection1)
            cmd.Parameters.AddRange(parameters)
            sqlConnection1.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Nothing becomes "", so the column gets an empty string rather than NULL, and longer text is
    ''' cut rather than rejected; with size 5, "ABCDEFG" is sent as "ABCDE".
    ''' </summary>
    Private Shared Function TextParam(ByVal name As String, ByVal value As String, ByVal size As Integer) As SqlParameter
        Dim text As String = If(value, "")
        ' Cutting here keeps an insert from failing on a long value, which matters most for Log,
        ' whose errors are swallowed, so a rejected row would leave no trace.
        If text.Length > size Then text = text.Substring(0, size)
        Return New SqlParameter(name, SqlDbType.VarChar, size) With {.Value = text}
    End Function

    ''' <summary>
    ''' A numeric key; text that is not a number gives NULL, which matches no row.
    ''' </summary>
    Private Shared Function IDParam(ByVal name As String, ByVal id As String) As SqlParameter
        ' Every key passed through this helper is sent as BigInt, whatever table it is compared
        ' against, including door and cardholder IDs.
        Return New SqlParameter(name, SqlDbType.BigInt) With {.Value = CmdID(id)}
    End Function

    ''' <summary>
    ''' A column of the device's Networks row (Devices.NetworkID is text, Networks.NetworkID a number).
    ''' </summary>
    Private Function LookupNetworkValueByDeviceID(ByVal deviceID As String, ByVal column As String, ByVal missing As String) As String
        ' Two round trips: the device's NetworkID is first read as text through LookupValue, then
        ' turned back into a numeric key for the Networks query.
        Try
            Dim networkID As String = LookupValue("SELECT NetworkID FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
            ' The caller's default stands for both an unknown device and a device with no network;
            ' LookupIPByDeviceID gets "NA" here, LookupNetworkTypeByDeviceID gets "0".
            If networkID = "" Then Return missing
            ' In this file the column is one of the literal names "IP", "Port" or "Type" passed by
            ' the three lookups below; only the key goes in as a parameter.
            Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand("SELECT " & column & " FROM Networks WHERE NetworkID = @NetworkID", sqlConnection1)
                cmd.Parameters.Add(IDParam("@NetworkID", networkID))
                sqlConnection1.Open()
                Dim result As Object = cmd.ExecuteScalar()
                ' A NULL in the network column also gives the caller's default rather than "".
                If result Is Nothing OrElse result Is DBNull.Value Then Return missing
                Return Convert.ToString(result).Trim
            End Using
        Catch
            ' Any failure, such as a query error, gives the default as well.
            Return missing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Runs the SQL text as given; callers can index Tables(tableName) without a check, but must
    ''' still expect zero rows and, after a failure, zero columns.
    ''' </summary>
    Public Function RetrieveCustomDataset(ByVal sql As String, ByVal tableName As String) As DataSet
        ' An invariant locale makes the table's sorting and string comparisons independent of the
        ' machine's culture.
        Dim ds As New DataSet With {.Locale = System.Globalization.CultureInfo.InvariantCulture}
        Try
            Using sqlConnection1 As New SqlConnection(LoadConnectionString())
                ' Fill opens and closes the connection itself, so no explicit Open is needed.
                Dim sqlDA As New SqlDataAdapter(sql, sqlConnection1)
                sqlDA.Fill(ds, tableName)
            End Using
        Catch
        End Try
        ' The named table is there even when the query failed.
        If Not ds.Tables.Contains(tableName) Then ds.Tables.Add(tableName)
        Return ds
    End Function

    Public Function RetrieveDevicesDataset() As DataSet
        ' Returns every column of every device row in a table named Devices.
        Return RetrieveCustomDataset("SELECT * FROM Devices", "Devices")
    End Function

    Public Function RetrieveEntireDevicesDataset() As DataSet
        ' Same query and table name as RetrieveDevicesDataset.
        Return RetrieveCustomDataset("SELECT * FROM Devices", "Devices")
    End Function

    Public Function DatabaseVersion() As String
        ' Reads the Value column of the 'Version' row; "" when that row is missing.
        Return LookupValue("SELECT Value FROM DatabaseParameters WHERE Parameter = 'Version'")
    End Function

    Public Function LookupDatabaseLastChange() As String
        ' Reads the Timestamp column, not Value, of this row; Convert.ToString formats the date in
        ' the current culture.
        Return LookupValue("SELECT Timestamp FROM DatabaseParameters WHERE Parameter = 'DatabaseLastChange'")
    End Function

    Public Sub SetClientStatus(ByVal status As String)
        Try
            ' The status is cut to 200 characters; a failure keeps the old status and is not
            ' reported.
            ExecuteCommand("UPDATE DatabaseParameters SET Value = @Value WHERE Parameter = 'ClientStatus'", TextParam("@Value", status, 200))
        Catch
        End Try
    End Sub

#Region " History "
    Public Sub Log(ByVal Transaction As String, ByVal LogType As String, ByVal ActionID As Integer, ByVal Property1 As String, ByVal Property2 As String, ByVal Property3 As String, ByVal Property4 As String, ByVal Reader As String, ByVal CardID As String, ByVal UserName As String, ByVal DoorName As String, ByVal AdminName As String, ByVal Location As String, ByVal UserID As String, ByVal DoorID As String, ByVal AdminID As String)
        ' Stamps HardwareTimestamp with the local time of the call, so both timestamps in the row
        ' are nearly equal; all sixteen values must be given here.
        Log(Date.Now, Transaction, LogType, ActionID, Property1, Property2, Property3, Property4, Reader, CardID, UserName, DoorName, AdminName, Location, UserID, DoorID, AdminID)
    End Sub

    ''' <summary>
    ''' Writes one History row. Values are cut to their column widths, and a failure is swallowed,
    ''' since this is called from catch blocks.
    ''' </summary>
    Public Sub Log(ByVal HardwareTimestamp As DateTime, ByVal Transaction As String, ByVal LogType As String, ByVal ActionID As Integer, Optional ByVal Property1 As String = "", Optional ByVal Property2 As String = "", Optional ByVal Property3 As String = "", Optional ByVal Property4 As String = "", Optional ByVal Reader As String = "", Optional ByVal CardID As String = "", Optional ByVal UserName As String = "", Optional ByVal DoorName As String = "", Optional ByVal AdminName As String = "", Optional ByVal Location As String = "", Optional ByVal UserID As String = "", Optional ByVal DoorID As String = "", Optional ByVal AdminID As String = "")
        Try
            ' Timestamp is always the local time of the insert while HardwareTimestamp is what the
            ' caller passed, and Reported is written as 0 for every new row.
            ExecuteCommand("INSERT INTO History (Timestamp, HardwareTimestamp, Message, LogType, Reported, ActionID, Property1, Property2, Property3, Property4, Reader, CardID, UserName, DoorName, AdminName, Location, UserID, DoorID, AdminID) VALUES (@Timestamp, @HardwareTimestamp, @Message, @LogType, 0, @ActionID, @Property1, @Property2, @Property3, @Property4, @Reader, @CardID, @UserName, @DoorName, @AdminName, @Location, @UserID, @DoorID, @AdminID)",
                New SqlParameter("@Timestamp", SqlDbType.DateTime) With {.Value = Date.Now},
                New SqlParameter("@HardwareTimestamp", SqlDbType.DateTime) With {.Value = HardwareTimestamp},
                TextParam("@Message", Transaction, 200), TextParam("@LogType", LogType, 30),
                New SqlParameter("@ActionID", SqlDbType.Int) With {.Value = ActionID},
                TextParam("@Property1", Property1, 40), TextParam("@Property2", Property2, 40), TextParam("@Property3", Property3, 40), TextParam("@Property4", Property4, 40),
                TextParam("@Reader", Reader, 40), TextParam("@CardID", CardID, 40), TextParam("@UserName", UserName, 40), TextParam("@DoorName", DoorName, 40),
                TextParam("@AdminName", AdminName, 40), TextParam("@Location", Location, 40), TextParam("@UserID", UserID, 40), TextParam("@DoorID", DoorID, 20), TextParam("@AdminID", AdminID, 40))
        Catch
        End Try
    End Sub
#End Region

#Region " Devices and networks "
    Public Function LookupDeviceTypeByDeviceID(ByVal deviceID As String) As String
        ' "" both for an unknown device and for a deviceID that is not a number.
        Return LookupValue("SELECT DeviceType FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
    End Function

    Public Function LookupEnableStatusByDeviceID(ByVal deviceID As String) As Boolean
        Dim enabled As String = LookupValue("SELECT Enabled FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
        ' Convert.ToString gives "True" or "False" for a bit column and "1" for a numeric one, so
        ' both forms count; anything else, including "" for a missing device, means disabled.
        Return enabled = "1" OrElse enabled.Equals("True", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsDeviceIDinDatabase(ByVal deviceID As String) As Boolean
        ' COUNT(*) always yields one row, so "" only comes from a failed query; Val("") is 0, so a
        ' failure reads as not present.
        Return Val(LookupValue("SELECT COUNT(*) FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))) > 0
    End Function

    Public Function LookupNetworkPasswordByDeviceID(ByVal deviceID As String) As String
        ' The network password is kept in Devices.Property4, not in Networks.
        Return LookupValue("SELECT Property4 FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
    End Function

    Public Function LookupIPByDeviceID(ByVal deviceID As String) As String
        Return LookupNetworkValueByDeviceID(deviceID, "IP", "NA")
    End Function

    Public Function LookupPortByDeviceID(ByVal deviceID As String) As String
        ' "" when missing, so a caller converting the port to a number must handle "".
        Return LookupNetworkValueByDeviceID(deviceID, "Port", "")
    End Function

    Public Function LookupNetworkTypeByDeviceID(ByVal deviceID As String) As String
        Return LookupNetworkValueByDeviceID(deviceID, "Type", "0")
    End Function

    ''' <summary>
    ''' Steps run in order: device row, its doors, the HardwareLastChange time, then a History row;
    ''' each uses its own connection with no transaction, so an exception skips the remaining steps
    ''' without any report.
    ''' </summary>
    Public Sub DeleteDeviceByDeviceID(ByVal deviceID As String, ByVal adminID As String)
        Try
            ExecuteCommand("DELETE FROM Devices WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
            ExecuteCommand("DELETE FROM Doors WHERE DeviceID = @DeviceID", IDParam("@DeviceID", deviceID))
            ExecuteCommand("UPDATE DatabaseParameters SET Timestamp = @Now WHERE Parameter = 'HardwareLastChange'", New SqlParameter("@Now", SqlDbType.DateTime) With {.Value = Date.Now})
            ' The History row carries only the message, type MESSAGE, action 0 and the adminID.
            Log("Device deleted, ID: " & deviceID.Trim, "MESSAGE", 0, "", "", "", "", "", "", "", "", "", "", "", "", adminID)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Devices.Property1 holds the link time ("12 ms.") or "NA".
    ''' </summary>
    Public Sub SetDeviceReturnTime(ByVal deviceID As String, ByVal value As String)
        Try
            ' The value is cut to 40 characters; an unknown device updates no row.
            ExecuteCommand("UPDATE Devices SET Property1 = @Value WHERE DeviceID = @DeviceID", TextParam("@Value", value, 40), IDParam("@DeviceID", deviceID))
        Catch
        End Try
    End Sub

    Public Sub ClearAllDeviceTimeReturns()
        Try
            ' Has no WHERE clause, so every device row is reset.
            ExecuteCommand("UPDATE Devices SET Property1 = 'NA'")
        Catch
        End Try
    End Sub
#End Region

#Region " Doors "
    Public Function LookupDeviceIDByDoorID(ByVal doorID As String) As String
        ' The DeviceID comes back as text, ready to feed the other lookups that take a device ID.
        Return LookupValue("SELECT DeviceID FROM Doors WHERE DoorID = @DoorID", IDParam("@DoorID", doorID))
    End Function

    Public Function LookupDoorNameByDoorID(ByVal doorID As String) As String
        Return LookupValue("SELECT DoorName FROM Doors WHERE DoorID = @DoorID", IDParam("@DoorID", doorID))
    End Function

    Public Function LookupDoorNumberByDoorID(ByVal doorID As String) As String
        Return LookupValue("SELECT DoorNumber FROM Doors WHERE DoorID = @DoorID", IDParam("@DoorID", doorID))
    End Function

    Public Function LookupUnlockDelayForDoor(ByVal doorID As String) As String
        Return LookupValue("SELECT UnlockDelay FROM Doors WHERE DoorID = @DoorID", IDParam("@DoorID", doorID))
    End Function

    Public Function GetDoorReswipeInterval(ByVal doorID As String) As String
        ' The reswipe interval is kept in Doors.Property4 and returned as text.
        Return LookupValue("SELECT Property4 FROM Doors WHERE DoorID = @DoorID", IDParam("@DoorID", doorID))
    End Function

    ''' <summary>
    ''' "0" when the device has no such door, so callers can still convert it.
    ''' </summary>
    Public Function LookupRelayDelayTimeByDeviceID(ByVal deviceID As String, ByVal doorNumber As String) As String
        ' DoorNumber is compared as text, so doorNumber is trimmed and cut to 10 characters before
        ' it is sent.
        Dim delay As String = LookupValue("SELECT UnlockDelay FROM Doors WHERE DeviceID = @DeviceID AND DoorNumber = @DoorNumber", IDParam("@DeviceID", deviceID), TextParam("@DoorNumber", Convert.ToString(doorNumber).Trim, 10))
        ' "" covers no matching door, a NULL delay and a failed query; a doorNumber of "2" on a
        ' device that only has door 1 gives "0".
        If delay = "" Then Return "0"
        Return delay
    End Function

    Public Function RetrieveDoorID(ByVal deviceID As String, ByVal position As Integer) As String
        ' The position is sent as its decimal text, 1 as "1", matching the text comparison used
        ' for DoorNumber; "" when no door sits at that position.
        Return LookupValue("SELECT DoorID FROM Doors WHERE DeviceID = @DeviceID AND DoorNumber = @DoorNumber", IDParam("@DeviceID", deviceID), TextParam("@DoorNumber", position.ToString, 10))
    End Function

    Public Function RetrieveDoorName(ByVal deviceID As String, ByVal position As Integer) As String
        Return LookupValue("SELECT DoorName FROM Doors WHERE DeviceID = @DeviceID AND DoorNumber = @DoorNumber", IDParam("@DeviceID", deviceID), TextParam("@DoorNumber", position.ToString, 10))
    End Function

    ''' <summary>
    ''' Doors.DPSStatus: "0" closed, "1" open, "" unknown.
    ''' </summary>
    Public Sub UpdateDPSStatus(ByVal doorID As Integer, ByVal status As String)
        Try
            ' doorID is already an Integer, so it goes in as Int rather than through IDParam; the
            ' status is cut to 5 characters.
            ExecuteCommand("UPDATE Doors SET DPSStatus = @Status WHERE DoorID = @DoorID", TextParam("@Status", status, 5), New SqlParameter("@DoorID", SqlDbType.Int) With {.Value = doorID})
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Doors.Property1: "0" locked, "1" unlocked, "" unknown.
    ''' </summary>
    Public Sub UpdateDoorStatus(ByVal doorID As Integer, ByVal status As String)
        Try
            ' Same pattern as UpdateDPSStatus, but the status is cut to 40 characters.
            ExecuteCommand("UPDATE Doors SET Property1 = @Status WHERE DoorID = @DoorID", TextParam("@Status", status, 40), New SqlParameter("@DoorID", SqlDbType.Int) With {.Value = doorID})
        Catch
        End Try
    End Sub
#End Region

#Region " Cards and cardholders "
    Public Function CardExpires(ByVal cardID As String) As Boolean
        ' Card IDs are matched as text of up to 40 characters, not as numeric keys.
        Dim expires As String = LookupValue("SELECT CardExpires FROM Cards WHERE CardID = @CardID", TextParam("@CardID", cardID, 40))
        ' Same rule as LookupEnableStatusByDeviceID; an unknown card counts as not expiring.
        Return expires = "1" OrElse expires.Equals("True", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function LookupCardholderIDByCardID(ByVal cardID As String) As String
        ' The cardholder ID comes back as text and is turned back into a numeric key by the name
        ' lookups.
        Return LookupValue("SELECT CardholderID FROM Cards WHERE CardID = @CardID", TextParam("@CardID", cardID, 40))
    End Function

    Public Function LookupAdminFirstName(ByVal adminID As String) As String
        ' Administrators are looked up in the Cardholders table by their ID.
        Return LookupValue("SELECT FirstName FROM Cardholders WHERE ID = @ID", IDParam("@ID", adminID))
    End Function

    Public Function LookupAdminLastName(ByVal adminID As String) As String
        Return LookupValue("SELECT LastName FROM Cardholders WHERE ID = @ID", IDParam("@ID", adminID))
    End Function

    ''' <summary>
    ''' "Last, First", or "" when there is no such cardholder.
    ''' </summary>
    Public Function LookupCardholderName(ByVal cardholderID As String) As String
        Dim names As String() = LookupCardholderNames(cardholderID)
        ' Only first and last names decide; LastName "Doe" with no FirstName gives "Doe, ".
        If names(0) = "" AndAlso names(2) = "" Then Return ""
        Return names(2) & ", " & names(0)
    End Function

    Public Function LookupCardholderNameByCardID(ByVal cardID As String) As String
        ' Card to cardholder to name; an unknown card yields "" at the first step, which the name
        ' lookup then ends as "".
        Return LookupCardholderName(LookupCardholderIDByCardID(cardID))
    End Function

    ''' <summary>
    ''' {FirstName, Initial, LastName}, "" where missing.
    ''' </summary>
    Public Function LookupCardholderNameByCardIDNameAsStringArray(ByVal cardID As String) As String()
        Return LookupCardholderNames(LookupCardholderIDByCardID(cardID))
    End Function

    ''' <summary>
    ''' Uses a DataSet because three columns are needed; any failure leaves the three slots as "".
    ''' </summary>
    Private Function LookupCardholderNames(ByVal cardholderID As String) As String()
        Dim names As String() = {"", "", ""}
        Try
            Dim ds As New DataSet
            Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand("SELECT FirstName, Initial, LastName FROM Cardholders WHERE ID = @ID", sqlConnection1)
                cmd.Parameters.Add(IDParam("@ID", cardholderID))
                Dim sqlDA As New SqlDataAdapter(cmd)
                sqlDA.Fill(ds, "Cardholders")
            End Using
            ' If several rows match, only the first is used.
            If ds.Tables("Cardholders").Rows.Count > 0 Then
                For i As Integer = 0 To 2
                    ' Convert.ToString turns DBNull into "", so a NULL Initial leaves that slot
                    ' empty.
                    names(i) = Convert.ToString(ds.Tables("Cardholders").Rows(0)(i)).Trim
                Next
            End If
        Catch
        End Try
        Return names
    End Function
#End Region

#Region " E-mail "
    Public Function EmailFrom() As String
        ' Reads the same first row of SMTPServerConfig that SendEmail uses for its server
        ' settings.
        Return LookupValue("SELECT TOP 1 EmailFrom FROM SMTPServerConfig")
    End Function

    ''' <summary>
    ''' Sends through the server in SMTPServerConfig and returns the text the client shows.
    ''' </summary>
    Public Function SendEmail(ByVal subject As String, ByVal body As String, ByVal emailTo As String, ByVal emailFrom As String, ByVal cc As String) As String
        Try
            ' RetrieveCustomDataset never throws, so an empty or failed configuration only shows
            ' up on the next line.
            Dim config As DataTable = RetrieveCustomDataset("SELECT TOP 1 ServerName, Port, RequiresAuthentication, UserName, Password, EnableSSL FROM SMTPServerConfig", "SMTPServerConfig").Tables("SMTPServerConfig")
            ' With no configuration row, Rows(0) throws and the catch returns that error as text.
            Dim row As DataRow = config.Rows(0)
            ' Trim on a Nothing address throws, which also ends in the catch; MailMessage accepts
            ' a comma-separated list of recipients in emailTo.
            Using message As New MailMessage(emailFrom.Trim, emailTo.Trim, subject, body)
                If Not String.IsNullOrEmpty(cc) Then message.CC.Add(cc.Trim)
                ' The port is read through text so a CHAR column converts; a non-numeric port
                ' throws into the catch.
                Using smtp As New SmtpClient(Convert.ToString(row("ServerName")).Trim, Convert.ToInt32(Convert.ToString(row("Port")).Trim))
                    ' A NULL EnableSSL means no SSL.
                    smtp.EnableSsl = Not IsDBNull(row("EnableSSL")) AndAlso Convert.ToBoolean(row("EnableSSL"))
                    ' Credentials are set only when authentication is required; otherwise
                    ' SmtpClient sends without them.
                    If Not IsDBNull(row("RequiresAuthentication")) AndAlso Convert.ToBoolean(row("RequiresAuthentication")) Then
                        smtp.Credentials = New System.Net.NetworkCredential(Convert.ToString(row("UserName")).Trim, Convert.ToString(row("Password")).Trim)
                    End If
                    smtp.Send(message)
                End Using
            End Using
            Return "Email sent successfully."
        Catch ex As Exception
            ' Errors come back as display text, never as an exception, so callers can tell success
            ' only by this text.
            Return "Email could not be sent: " & ex.Message
        End Try
    End Function
#End Region

End Class
