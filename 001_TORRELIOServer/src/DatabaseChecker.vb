Imports System.Data.SqlClient
''' <summary>
''' Startup database cleanup and checking processes.
''' </summary>
Friend Class DatabaseChecker

    ''' <summary>
    ''' Order matters. The panic column checks must run before PanicCardsNullCheck, which reads
    ''' those columns. The password conversion must come before CheckPassWordSha, which must
    ''' come before UpdateDBVersion. DeleteStrayDoors follows ConnectedDevicesCheck, so doors of
    ''' devices removed there are removed too. A check that throws stops every later one.
    ''' </summary>
    Public Sub DatabaseIntegrityCheck()
        'Checks that certain database elements are entered into the database, to prevent program from running with missing data
        'All database integrity checks run at startup and only at startup
        'Convert password table
        ConvertPasswordColumnsCheck()

        'Remove devices in device list that have no network type and IP address
        ConnectedDevicesCheck()

        'Fill in missing expiration values for cards in database
        FillCardsNullValues()

        ' Delete cards with no cardholders
        CardsValidCardholderCheck()

        ' Check for the media type, fingerprint if door controller
        MediaTypeCheck()

        ' Delete doors with no host
        DeleteStrayDoors()

        ' Delete cards without any Card iD associated with them
        DeleteCardsWithoutID()

        ' Populate the empty rows of the database parameters table with default entries
        UpdateDatabaseParametersTable()

        'Check for the CommandQUeue table
        CheckForCommandQueue()

        ' for customers that upgraded, add in the enabled column.
        CheckForEnableColumnInDevices()

        ' Check for email from field in SMTP Server Config
        CheckEmailTableForEmailFrom()

        'Check for panic mode cards table
        CheckCardTableForPanicSetCards()
        CheckCardTableForPanicResetCards()

        'Check the panic cards, if any, and set their flags
        PanicCardsNullCheck()
        ' On a database older than 6, ConvertPasswordColumnsCheck has just written version
        ' 6.0, which parses as 6 here, so the admin reset still runs. Keep UpdateDBVersion
        ' after this call, because once the version reads 7.0 later startups skip the reset.
        CheckPassWordSha()
        UpdateDBVersion()
        Dim db As New DataAccess
        ' Reached only if no check above throws. CheckPassWordSha logs its own failure, and
        ' several column checks swallow theirs.
        db.Log("Database integrity check complete.", "MESSAGE", 9070, "", "", "", "", "", "", "", Environment.MachineName, "", "", "", "", "")
    End Sub

    Private Sub CheckPassWordSha()
        Dim da As New DataAccess
        Try
            Dim version As String = da.DatabaseVersion
            'Get the highest level of the version before the last period (".")
            Dim i As Integer = version.LastIndexOf(".")
            If i > 0 Then
                version = version.Substring(0, i)
            End If
            ' Only the part before the last period is compared. "6.2.1" becomes "6.2" (6.2, no
            ' reset), "6.2" becomes "6" (below 6.2, reset runs), and "7" has no period and
            ' stays 7.
            If Double.Parse(version, System.Globalization.CultureInfo.InvariantCulture) < 6.2 Then
                ' ClearAdminStates removes every cardholder's admin flag, login and stored
                ' password, so afterwards the only administrator is the one
                ' ReplaceAdminAccount writes. If ClearAdminStates throws, ReplaceAdminAccount
                ' is skipped and the failure is only logged.
                ClearAdminStates()
                ReplaceAdminAccount()
            End If
        Catch ex As Exception
            da.Log("SHA Conversion process failed: " & ex.Message, "MESSAGE", 9070, "", "", "", "", "", "", "", Environment.MachineName, "", "", "", "", "")
        End Try
    End Sub


    Public Sub UpdateDBVersion()
        'Get the highest level of the version before the last period (".")
        Dim da As New DataAccess
        Dim version As String = da.DatabaseVersion
        Dim i As Integer = version.LastIndexOf(".")
        If i > 0 Then
            version = version.Substring(0, i)
        End If
        ' "7.0" reads back as 7, so later startups skip this update. If no row has Parameter
        ' 'Version', nothing changes and no row is added. A non-numeric version throws here
        ' uncaught, which ends DatabaseIntegrityCheck before its completion log entry.
        If Double.Parse(version, System.Globalization.CultureInfo.InvariantCulture) < 7 Then
            Dim query As String = "UPDATE dbo.DatabaseParameters SET Value = '7.0' WHERE Parameter = 'Version'"
            Using sqlConnection1 As New SqlConnection(LoadConnectionString()), cmd As New SqlCommand(query, sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The drop must come before the add, since both use the column name AdminPassword. Each
    ''' statement opens and closes the shared connection itself. An exception stops the
    ''' remaining statements.
    ''' </summary>
    Public Sub ClearAdminStates()
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            Using cmd As New SqlCommand("ALTER TABLE Cardholders DROP COLUMN AdminPassword;", sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
            Using cmd As New SqlCommand("UPDATE Cardholders SET AdminBoolean = 0;", sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
            Using cmd As New SqlCommand("UPDATE Cardholders SET AdminLogin = '';", sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
            Using cmd As New SqlCommand("ALTER TABLE Cardholders ADD AdminPassword BINARY(36);", sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
            Using cmd As New SqlCommand("UPDATE Cardholders SET AdminPassword = 0;", sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The default admin is matched by FirstName 'Default' and LastName 'Admin'. If several
    ''' rows match, all get login 'admin' and the same password. If none match, one row is
    ''' inserted.
    ''' </summary>
    Public Sub ReplaceAdminAccount()
        'Removes the default admin account and creates a new default admin account based on installed database version
        Using sqlConnection1 As New SqlConnection(LoadConnectionString())
            Dim crypt As New Cryptography
            Dim Password As Byte() = crypt.CreateDBPassword("password")
            Dim db As New DataAccess
            If db.RetrieveCustomDataset("SELECT * FROM Cardholders WHERE FirstName = 'Default' AND LastName = 'Admin'; ", "Cardholders").Tables("Cardholders").Rows.Count > 0 Then
                Using cmd As New SqlCommand("UPDATE Cardholders SET AdminPassword = @Content, AdminLogin = 'admin', AdminBoolean = 1 WHERE FirstName = 'Default' AND LastName = 'Admin'", sqlConnection1)
                    cmd.Parameters.Add("@Content", SqlDbType.VarBinary).Value = Password

                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                    sqlConnection1.Close()
                End Using
            Else
                Using cmd As New SqlCommand("INSERT INTO dbo.Cardholders(Firstname,Lastname,AdminBoolean,AdminLogin,AdminPassword) VALUES('Default','Admin',1,'admin',@Content)", sqlConnection1)
                    cmd.Parameters.Add("@Content", SqlDbType.VarBinary).Value = Password
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                    sqlConnection1.Close()
                End Using
            End If
        End Using
    End Sub

    Private Sub ConnectedDevicesCheck()
        'Delete devices in the Devices table that have no condition information
        Dim da As New DataAccess
        Dim ds As DataSet = da.RetrieveEntireDevicesDataset
        If ds.Tables("Devices").Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To ds.Tables("Devices").Rows.Count - 1
                Dim deviceID As String = Convert.ToString(ds.Tables("Devices").Rows(i)("DeviceID")).Trim
                Dim lclNetwork As String = da.LookupNetworkTypeByDeviceID(deviceID)
                Dim lclConn As String = da.LookupIPByDeviceID(deviceID)
                ' A device is removed only when both lookups agree: network type "0" and IP
                ' "NA". The loop reads a dataset snapshot, so deleting in the database does
                ' not shift it.
                If lclNetwork = "0" AndAlso lclConn = "NA" Then
                    da.DeleteDeviceByDeviceID(Convert.ToString(ds.Tables("Devices").Rows(i)("DeviceID")), "HMSSERVER")
                End If
            Next i
        End If

    End Sub


    ''' <summary>
    ''' No card is deleted. Missing CardExpires becomes False and missing
    ''' ExpirationDate becomes today.
    ''' </summary>
    Private Sub FillCardsNullValues()
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim expcmd As String = "SELECT * FROM Cards"
            Dim sqlDA As New SqlClient.SqlDataAdapter(expcmd, sqlConnection1)
            ' The builder attaches itself to the adapter when created. Without it, Update has
            ' no commands for the changed rows. Its generated commands need a primary key or
            ' unique column in the SELECT, or Update throws once a row has changed.
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "Cards")
            Dim i As Integer
            For i = 0 To sqlDS.Tables("Cards").Rows.Count - 1
                ' A NULL value reads as "" through ToString, so IsNullOrEmpty catches NULL as
                ' well as empty text.
                If String.IsNullOrEmpty(sqlDS.Tables("Cards").Rows(i)("CardExpires").ToString) Then
                    sqlDS.Tables("Cards").Rows(i)("CardExpires") = Convert.ToBoolean("False")

                End If
                If String.IsNullOrEmpty(sqlDS.Tables("Cards").Rows(i)("ExpirationDate").ToString) Then
                    ' ToShortDateString formats with the service process's current culture, so
                    ' the text stored depends on that setting.
                    sqlDS.Tables("Cards").Rows(i)("ExpirationDate") = Date.Today.ToShortDateString()
                End If
            Next
            sqlDA.Update(sqlDS, "Cards")
        End Using
    End Sub


    ''' <summary>
    ''' A card survives only if its trimmed CardholderID equals the trimmed text of some
    ''' Cardholders.ID. With an empty Cardholders table, every card is deleted. A NULL
    ''' CardholderID is compared as an empty string.
    ''' </summary>
    Private Sub CardsValidCardholderCheck()
        'Check for cards with no cardholder and remove them from the database  
        Dim da As New DataAccess
        Dim cardholderTable As DataSet = da.RetrieveCustomDataset("SELECT ID FROM Cardholders", "Cardholders")
        Dim sqlSelect As String = "SELECT * FROM Cards;"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlSelect, sqlConnection1)
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "Cards")
            For i As Integer = 0 To sqlDS.Tables("Cards").Rows.Count - 1
                Dim id As String = sqlDS.Tables("Cards").Rows(i)("CardholderID").ToString.Trim
                Dim found As Boolean = False
                For j As Integer = 0 To cardholderTable.Tables("Cardholders").Rows.Count - 1
                    If cardholderTable.Tables("Cardholders").Rows(j)("ID").ToString.Trim = id Then
                        found = True
                    End If
                Next
                If found = False Then
                    ' Delete only marks a row filled from the database as Deleted. The row
                    ' stays in Rows, so the index loop is not shifted, and Update then issues
                    ' the DELETEs.
                    sqlDS.Tables("Cards").Rows(i).Delete()
                End If
            Next
            sqlDA.Update(sqlDS, "Cards")
        End Using
    End Sub

    Private Sub MediaTypeCheck()
        'Check for media type of doors, fingerprint if door controller
        Dim da As New DataAccess
        Dim sqlSelect As String = "SELECT * FROM Doors"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlSelect, sqlConnection1)
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "Doors")
            For i As Integer = 0 To sqlDS.Tables("Doors").Rows.Count - 1
                If String.IsNullOrEmpty(sqlDS.Tables("Doors").Rows(i)("MediaType").ToString) Then
                    Dim deviceID As String = sqlDS.Tables("Doors").Rows(i)("DeviceID").ToString.Trim
                    ' Only empty MediaType values are filled. Device type "50" gives
                    ' FINGERPRINT, and any other result gives CARD.
                    If da.LookupDeviceTypeByDeviceID(deviceID) = "50" Then
                        sqlDS.Tables("Doors").Rows(i)("MediaType") = "FINGERPRINT"
                    Else
                        sqlDS.Tables("Doors").Rows(i)("MediaType") = "CARD"
                    End If
                End If
            Next
            sqlDA.Update(sqlDS, "Doors")
        End Using
    End Sub

    ''' <summary>
    ''' A door is deleted when IsDeviceIDinDatabase does not find its trimmed DeviceID.
    ''' </summary>
    Private Sub DeleteStrayDoors()
        'Delete doors with no host
        Dim da As New DataAccess
        Dim sqlSelect As String = "SELECT * FROM Doors"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlSelect, sqlConnection1)
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "Doors")
            For i As Integer = 0 To sqlDS.Tables("Doors").Rows.Count - 1
                If da.IsDeviceIDinDatabase(sqlDS.Tables("Doors").Rows(i)("DeviceID").ToString.Trim) = False Then
                    sqlDS.Tables("Doors").Rows(i).Delete()
                End If
            Next
            sqlDA.Update(sqlDS, "Doors")
        End Using
    End Sub

    Private Sub DeleteCardsWithoutID()
        ' SQL Server ignores trailing spaces when comparing strings, so a CardID of only
        ' spaces also matches. A NULL CardID does not match = '' and is kept.
        Dim sql As String = "DELETE FROM Cards WHERE CardID = '';"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Using cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                sqlConnection1.Open()
                cmd.ExecuteNonQuery()
                sqlConnection1.Close()
            End Using
        End Using
    End Sub

    Private Sub UpdateDatabaseParametersTable()
        Dim sqlSelect As String = "SELECT * FROM DatabaseParameters"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim sqlDA As New SqlClient.SqlDataAdapter(sqlSelect, sqlConnection1)
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            Dim sqlDR As DataRow
            Dim CurrentData As Boolean
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "DatabaseParameters")
            ' 1 to 14 matches the Data1 to Data14 fields of AddCardholder. Each missing DataN
            ' parameter is added with the label "Data N" (with a space) as its value. Existing
            ' rows are left unchanged.
            For i As Integer = 1 To 14
                CurrentData = False
                For j As Integer = 0 To sqlDS.Tables("DatabaseParameters").Rows.Count - 1
                    ' Trimmed so trailing padding does not block a match.
                    If sqlDS.Tables("DatabaseParameters").Rows(j)("Parameter").ToString.Trim & "" = "Data" & i.ToString Then
                        CurrentData = True
                        Exit For
                    End If
                Next
                If CurrentData = False Then
                    sqlDR = sqlDS.Tables("DatabaseParameters").NewRow
                    sqlDR("Parameter") = "Data" & i.ToString
                    sqlDR("Value") = "Data " & i.ToString
                    sqlDS.Tables("DatabaseParameters").Rows.Add(sqlDR)
                End If
            Next i
            sqlDA.Update(sqlDS, "DatabaseParameters")
            ' Refilling loads rows as Unchanged, so the second Update writes only a
            ' ClientStatus row added below.
            sqlDA.Fill(sqlDS, "DatabaseParameters")

            CurrentData = False

            For i As Integer = 0 To sqlDS.Tables("DatabaseParameters").Rows.Count - 1
                If sqlDS.Tables("DatabaseParameters").Rows(i)("Parameter").ToString.Trim = "ClientStatus" Then
                    CurrentData = True
                    Exit For
                End If

            Next
            ' ClientStatus gets "Ready." only when the row is missing. An existing value is
            ' never reset here.
            If CurrentData = False Then
                sqlDR = sqlDS.Tables("DatabaseParameters").NewRow
                sqlDR("Parameter") = "ClientStatus"
                sqlDR("Value") = "Ready."
                sqlDS.Tables("DatabaseParameters").Rows.Add(sqlDR)
            End If
            sqlDA.Update(sqlDS, "DatabaseParameters")
        End Using
    End Sub

    Private Sub CheckForCommandQueue()
        ' We need to check and make sure that the database has the Command queues table so we add it in if it is missing for compatibility purposes.
        Dim sql1 As String
        ' This checks only for a user table of that name. TransactionID is an identity primary
        ' key starting at 1.
        If TableExists("CommandQueue") = False Then
            sql1 = "CREATE TABLE CommandQueue (TransactionID INT IDENTITY(1,1) CONSTRAINT PK_Command PRIMARY KEY, Command varchar(10),Parameter1 varchar(255),Parameter2 varchar(255),Parameter3 varchar(255),Parameter4 varchar(255),Parameter5 varchar(255));"
            Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
                Using cmd As New SqlClient.SqlCommand(sql1, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                    sqlConnection1.Close()
                End Using
            End Using
        End If
    End Sub

    Private Sub CheckForEnableColumnInDevices()
        ' We now have an enable column in the device table so we need to check for it and add in if it is missing. this will almost always run the first time for updated customers.
        Dim da As New DataAccess
        Dim ds As DataSet = da.RetrieveCustomDataset("SELECT TOP 1 * From Devices", "Devices")
        Try
            If Not ds.Tables("Devices").Columns.Contains("Enabled") Then
                Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString())
                    Using cmd As New SqlClient.SqlCommand("ALTER TABLE Devices ADD Enabled bit;", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                    End Using
                    ' The add and the fill are separate commands on the one open connection.
                    ' SQL Server compiles a whole batch first, so an UPDATE naming a column
                    ' added in that same batch fails. The column has no default, so later
                    ' inserts that omit it leave it NULL. All errors here are swallowed.
                    Using cmd As New SqlClient.SqlCommand("UPDATE Devices SET Enabled = '1';", sqlConnection1)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If
        Catch
        End Try
    End Sub

    Private Sub CheckEmailTableForEmailFrom()
        ' We now have an email from column in the email configuration so we need to check for it and add in if needed.
        Dim da As New DataAccess
        Dim ds As DataSet = da.RetrieveCustomDataset("SELECT TOP 1 * FROM SMTPServerConfig", "SMTPServerConfig")
        Try
            If Not ds.Tables("SMTPServerConfig").Columns.Contains("EmailFrom") Then
                Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString())
                    ' Existing configuration rows get NULL in EmailFrom. CHAR(500) pads any
                    ' stored value with spaces to 500 characters.
                    Using cmd As New SqlClient.SqlCommand("ALTER TABLE SMTPServerConfig ADD EmailFrom CHAR(500);", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                    End Using
                End Using

            End If
        Catch

        End Try
    End Sub

    Private Sub PanicCardsNullCheck()
        'this ensures that panic cards are properly set
        Dim da As New DataAccess
        Dim expcmd As String = "SELECT * FROM Cards"
        Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString)
            Dim sqlDA As New SqlClient.SqlDataAdapter(expcmd, sqlConnection1)
            Dim cb As New SqlClient.SqlCommandBuilder(sqlDA)
            Dim sqlDS As New DataSet
            sqlConnection1.Open()
            sqlDA.Fill(sqlDS, "Cards")
            For i As Integer = 0 To sqlDS.Tables("Cards").Rows.Count - 1
                ' Only NULL or empty flags become false. Cards that already have a value keep
                ' it.
                If String.IsNullOrEmpty(sqlDS.Tables("Cards").Rows(i)("PanicModeSetCard").ToString) Then
                    sqlDS.Tables("Cards").Rows(i)("PanicModeSetCard") = "false"
                End If
                If String.IsNullOrEmpty(sqlDS.Tables("Cards").Rows(i)("PanicModeResetCard").ToString) Then
                    sqlDS.Tables("Cards").Rows(i)("PanicModeResetCard") = "false"
                End If
            Next
            sqlDA.Update(sqlDS, "Cards")
        End Using
    End Sub

    Private Sub CheckCardTableForPanicSetCards()
        ' We need to check and make sure that the database has the Panic Mode Set Cards Column so we add it in if it is missing for compatibility purposes.
        Dim da As New DataAccess
        Dim ds As DataSet = da.RetrieveCustomDataset("SELECT TOP 1 * FROM Cards", "Cards")
        Try
            If Not ds.Tables("Cards").Columns.Contains("PanicModeSetCard") Then
                Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString())
                    Using cmd As New SqlClient.SqlCommand("ALTER TABLE Cards ADD PanicModeSetCard BIT;", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                        sqlConnection1.Close()
                    End Using
                    ' Every existing card gets 0, in a separate command for the same
                    ' batch-compile reason as in CheckForEnableColumnInDevices. Errors are
                    ' swallowed, so a failed add leaves the column missing and
                    ' PanicCardsNullCheck then throws on it.
                    Using cmd As New SqlClient.SqlCommand("UPDATE Cards SET PanicModeSetCard = '0';", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                        sqlConnection1.Close()
                    End Using
                End Using
            End If
        Catch
        End Try
    End Sub

    Private Sub CheckCardTableForPanicResetCards()
        ' We need to check and make sure that the database has a panic mode reset cards column so we add it in if it is missing for compatibility purposes.
        Dim da As New DataAccess
        Dim ds As DataSet = da.RetrieveCustomDataset("SELECT TOP 1 * FROM Cards", "Cards")
        Try
            If Not ds.Tables("Cards").Columns.Contains("PanicModeResetCard") Then
                Using sqlConnection1 As New System.Data.SqlClient.SqlConnection(LoadConnectionString())
                    Using cmd As New SqlClient.SqlCommand("ALTER TABLE Cards ADD PanicModeResetCard BIT;", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                        sqlConnection1.Close()
                    End Using
                    Using cmd As New SqlClient.SqlCommand("UPDATE Cards SET PanicModeResetCard = '0';", sqlConnection1)
                        sqlConnection1.Open()
                        cmd.ExecuteNonQuery()
                        sqlConnection1.Close()
                    End Using
                End Using
            End If
        Catch
        End Try
    End Sub

    Private Function TableExists(tableNameAndSchema As String) As Boolean
        'if false, the table has to be created.

        ' Before we go any farther we need to make sure that everything is prepped to go into the database.
        LoadConnectionString()

        Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString)
            Dim cmd As New SqlClient.SqlCommand("IF OBJECT_ID(@TableName, 'U') IS NOT NULL SELECT 'true' ELSE SELECT 'false'", sqlConnection1)
            ' 776 is the length of OBJECT_ID's nvarchar(776) argument, which is enough for a
            ' schema-qualified name. An unqualified name resolves in the caller's default
            ' schema. ExecuteScalar returns the text 'true' or 'false', which
            ' Convert.ToBoolean parses.
            cmd.Parameters.Add("@TableName", SqlDbType.NVarChar, 776).Value = tableNameAndSchema
            cmd.CommandType = System.Data.CommandType.Text

            sqlConnection1.Open()
            Return Convert.ToBoolean(cmd.ExecuteScalar())
        End Using
    End Function

    Private Sub ConvertPasswordColumnsCheck()
        'Converts the passwords from the cardholder table to the new (slower) format.
        Dim da As New DataAccess
        LoadConnectionString()

        Dim version As String = da.DatabaseVersion
        'Get the highest level of the version before the last period (".")
        Dim i As Integer = version.LastIndexOf(".")
        If i > 0 Then
            version = version.Substring(0, i)
        End If
        ' This runs only below version 6. Each step has its own Try, so a step already done on
        ' an earlier, interrupted run does not stop the later ones (for example, the column
        ' already exists or the procedure is gone).
        If Double.Parse(version, System.Globalization.CultureInfo.InvariantCulture) < 6 Then
            Try
                'Attempt to create AdminPassword replacement field
                Dim sql As String = "ALTER TABLE Cardholders ADD AdminPasswordNew BINARY(24) NULL"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                'If it gets here, the column is already created.
            End Try

            Try
                'Transfer passwords to AdminPasswordNew
                Dim sql As String = "UPDATE Cardholders SET AdminPasswordNew = CONVERT(BINARY(24),AdminPassword)"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch

            End Try
            Try
                'Drop ADDCardholder Procedure so AdminPassword column can be deleted
                Dim sql As String = "DROP PROCEDURE AddCardholder"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                'If be here, the procedure already doesn't exist
            End Try
            Try
                'Delete AdminPassword field, safe for future column insertion order
                Dim sql As String = "ALTER TABLE Cardholders DROP COLUMN AdminPassword"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                'If it gets here, the column is already deleted
            End Try
            Try
                'Rename AdminPasswordNew to AdminPassword
                Dim sql As String = "EXEC sp_rename 'Cardholders.AdminPasswordNew', 'AdminPassword', 'COLUMN';"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch

            End Try
            ' This must follow the rename. The INSERT names AdminPassword on an existing
            ' table, and SQL Server rejects a procedure that names a column the table lacks.
            Try
                'Recreate AddCardholder to include the new AdminPassword column.
                Dim sql As String = "CREATE PROCEDURE AddCardholder (@FirstName char(50),@Lastname char(50),@Initial char(2),@Address1 char(40),@Address2 char(40),@City char(30),@State char(30),@Country char(50),@Zip char(20),@Phone1 Char(20),@Phone2 Char(20),@PhoneCell Char(20),@Company char(60),@Position char(40),@Department char(40),@Fax char(20),@Email char(40),@Web char(40),@Data1 char(40),@Data2 char(40),@Data3 char(40),@Data4 char(40),@Data5 char(40),@Data6 char(40),@Data7 char(40),@Data8 char(40),@Data9 char(40),@Data10 char(40),@Data11 char(40),@Data12 char(40),@Data13 char(40),@Data14 char(40),@Notes char(6000),@AdminLogin char(20),@AdminPassword BINARY(24),@AdminBoolean bit,@PhotoBoolean bit,@ID bigint OUTPUT) AS INSERT INTO Cardholders(FirstName,Lastname,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web,Data1,Data2,Data3,Data4,Data5,Data6,Data7,Data8,Data9,Data10,Data11,Data12,Data13,Data14,Notes,AdminLogin,AdminPassword,AdminBoolean,PhotoBoolean) VALUES(@FirstName,@Lastname,@Initial,@Address1,@Address2,@City,@State,@Country,@Zip,@Phone1,@Phone2,@PhoneCell,@Company,@Position,@Department,@Fax,@Email,@Web,@Data1,@Data2,@Data3,@Data4,@Data5,@Data6,@Data7,@Data8,@Data9,@Data10,@Data11,@Data12,@Data13,@Data14,@Notes,@AdminLogin,@AdminPassword,@AdminBoolean,@PhotoBoolean) SELECT @ID = @@Identity RETURN;"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(sql, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch

            End Try
            ' The version is written even when earlier steps failed, because every failure
            ' above is swallowed.
            Try
                Dim query As String = "UPDATE dbo.DatabaseParameters SET Value = '6.0' WHERE Parameter = 'Version'"
                Using sqlConnection1 As New SqlClient.SqlConnection(LoadConnectionString), cmd As New SqlClient.SqlCommand(query, sqlConnection1)
                    sqlConnection1.Open()
                    cmd.ExecuteNonQuery()
                End Using
            Catch
            End Try
        End If
    End Sub


End Class
