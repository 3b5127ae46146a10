/*
 * Sets up a SQL Server instance and the access-control database on it in three separate calls.
 * InstallSQL runs the bundled setup for a named instance with SQL logins turned on, and
 * InstallTools runs the bundled management-tools installer. CreateDatabase connects to that
 * instance as sa and builds the schema, the stored procedures and the seed rows. It then stores
 * the connection string in the registry and adds a default administrator. CreateDatabase needs
 * InstallSQL to have finished for the same instance name, because it logs in with SQL
 * authentication at .\instance. Both installers are found relative to the process working
 * directory.
 */
using System;
using System.Data.SqlClient;
using Microsoft.SqlServer.Management.Common;
using System.Windows.Forms;
using System.ServiceProcess;
using System.Diagnostics;

namespace TelviVan
{
    /// <summary>
    /// Installs SQL Server and its tools, then builds the access-control database. Each step
    /// reports failures itself (message box or console) instead of throwing, so a caller cannot
    /// tell from the call alone whether a step succeeded.
    /// </summary>
    class SQL_Operations
    {
        /// <summary>
        /// Blocks until SQL Server setup exits. Double quotes are stripped from the instance name
        /// so it cannot end the quoted /INSTANCENAME value early, and null becomes an empty name;
        /// for example My"Inst is passed as "MyInst". /SECURITYMODE=SQL turns on SQL logins with
        /// the sa password given here, and CreateDatabase relies on that login to connect.
        /// </summary>
        public void InstallSQL(string instance)
        {
            try
            {
                // The path is relative to the working directory, not to the executable's folder.
                // /QS runs setup unattended with only a progress display, and
                // /SkipRules=RebootRequiredCheck lets it go on while a restart is pending.
                Process startProcess = Process.Start(".\\\\SQLServer\\setup.exe", "/QS /IACCEPTSQLSERVERLICENSETERMS /ACTION=install /FEATURES=SQL /INSTANCENAME=\"" + (instance ?? string.Empty).Replace("\"", string.Empty) + "\" /SkipRules=RebootRequiredCheck /SAPWD=SA_PASSWORD_PLACEHOLDER /SECURITYMODE=SQL");
                // The exit code is not read, so a setup that fails on its own still returns here
                // normally; only a failure to start the process reaches the catch.
                startProcess.WaitForExit();
            }
            catch (Exception e)
            {
                MessageBox.Show("Error installing SQL: " + e.Message);
            }
        }

        /// <summary>
        /// Runs the bundled management-tools installer with no arguments and waits for it to exit;
        /// as in InstallSQL, only a failure to launch is reported.
        /// </summary>
        public void InstallTools()
        {
            try
            {
                ProcessStartInfo ssmsInstallerProcessInfo = new ProcessStartInfo();
                ssmsInstallerProcessInfo.FileName = System.IO.Path.Combine(".", "SQLServer", "vs_SSMS.exe");
                // Shell execution has to be off for RedirectStandardOutput to be allowed.
                ssmsInstallerProcessInfo.UseShellExecute = false;
                ssmsInstallerProcessInfo.Arguments = "";
                ssmsInstallerProcessInfo.RedirectStandardOutput = true;
                ssmsInstallerProcessInfo.WindowStyle = ProcessWindowStyle.Hidden;
                Process process = Process.Start(ssmsInstallerProcessInfo);
                process.WaitForExit();
            }
            catch (Exception e)
            {
                MessageBox.Show("Error installing SQL Tools: " + e.Message);
            }
        }


        /// <summary>
        /// Needs the instance made by InstallSQL with SQL logins on. The order is fixed: create the
        /// database outside any transaction, switch to it, and create all tables in one
        /// transaction. Next it adds the stored procedures one per batch and seeds the parameter
        /// rows in a second transaction. Last, it reconnects through ADO.NET with the catalog set
        /// and adds the default administrator. Any exception stops the sequence where it happened
        /// and is printed to the console, so a partly built database can be left behind.
        /// </summary>
        public void CreateDatabase(string databaseName, string instanceName)
        {
            ServerConnection serverConn = new ServerConnection();
            // Integrated Security=False makes the connection log in as sa with SQL authentication;
            // with instanceName Main the server part reads Server=.\Main, a named instance on the
            // local machine.
            string connectionstring = String.Format("Integrated Security=False;Server=.\\" + instanceName + ";User Id=sa;Password=SA_PASSWORD_PLACEHOLDER;Encrypt=False;");
            serverConn.ConnectionString = connectionstring;
            try
             {
                serverConn.Connect();
                // CREATE DATABASE cannot run inside a user transaction, so it comes before
                // BeginTransaction. The fixed collation makes text comparisons case-insensitive
                // whatever the server default is.
                serverConn.ExecuteNonQuery("CREATE DATABASE " + QuoteIdentifier(databaseName) + " COLLATE SQL_Latin1_General_CP1_CI_AS;");
                // USE changes the current database of this connection only, so every unqualified
                // table name below lands in the new database; it must stay ahead of the first
                // CREATE TABLE.
                serverConn.ExecuteNonQuery("USE " + QuoteIdentifier(databaseName) + ";");
                // Every table is created in this one transaction, and all of them become visible
                // together at the commit.
                serverConn.BeginTransaction();
                // CHAR columns are fixed width, so stored values come back padded with trailing
                // spaces to the declared length, for example 35 characters for AccessLevelID.
                // IDENTITY(1,1) numbers rows from 1 upward.
                serverConn.ExecuteNonQuery("CREATE TABLE AccessLevelMatrix (AccessLevelID CHAR(35) NOT NULL, DoorID CHAR(35), DoorName CHAR(35),ScheduleID CHAR(35),ScheduleName CHAR(35),EntryID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevelMatrix PRIMARY KEY);");
                serverConn.ExecuteNonQuery("CREATE TABLE AccessLevels (AccessLevelName CHAR(35),ID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevels PRIMARY KEY);");
                // The FP tables copy the layout of AccessLevelMatrix and AccessLevels column for
                // column, each with its own key and identity counter.
                serverConn.ExecuteNonQuery("CREATE TABLE AccessLevelMatrixFP (AccessLevelID CHAR(35) NOT NULL, DoorID CHAR(35), DoorName CHAR(35),ScheduleID CHAR(35),ScheduleName CHAR(35),EntryID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevelMatrixFP PRIMARY KEY);");
                serverConn.ExecuteNonQuery("CREATE TABLE AccessLevelsFP (AccessLevelName CHAR(35),ID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevelsFP PRIMARY KEY);");
                // Cards is keyed by the CardID string itself, so inserting a duplicate CardID
                // fails on PK_Cards.
                serverConn.ExecuteNonQuery("CREATE TABLE Cards (CardID CHAR(40) NOT NULL CONSTRAINT PK_Cards PRIMARY KEY,CardholderID CHAR(40) NOT NULL,AccessLevel CHAR(50) NOT NULL,CreationDate DATETIME NOT NULL,Status CHAR(20),CardExpires BIT,ExpirationDate DATETIME,PanicModeSetCard BIT,PanicModeResetCard BIT);");
                serverConn.ExecuteNonQuery("CREATE TABLE Devices (Enabled bit,DeviceName CHAR(40),DeviceType CHAR(40),NetworkID CHAR(12),Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),DeviceID BIGINT IDENTITY(1,1) CONSTRAINT PK_Devices PRIMARY KEY);");
                serverConn.ExecuteNonQuery("CREATE TABLE Doors (DoorID INT IDENTITY(1,1) CONSTRAINT PK_Doors PRIMARY KEY,DoorName CHAR(40),Property1 CHAR(40),DPSStatus CHAR(5),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),DoorNumber CHAR(10),UnlockDelay CHAR(10),DeviceID INT,MediaType CHAR(20));");
                serverConn.ExecuteNonQuery("CREATE TABLE EventHolidays (HolidayID BIGINT IDENTITY(1,1) CONSTRAINT PK_EventHolidays PRIMARY KEY,Name CHAR(40),StartDate DATETIME, EndDate DATETIME);");
                // FieldNumber is the key but not an identity, so callers supply each number and a
                // repeated number is rejected.
                serverConn.ExecuteNonQuery("CREATE TABLE FieldNameConversions (FieldName CHAR(50),FieldNumber INT CONSTRAINT PK_FieldNameConversions PRIMARY KEY);");
                serverConn.ExecuteNonQuery("CREATE TABLE History (Timestamp DATETIME,HardwareTimestamp DATETIME,Message CHAR(200),LogType CHAR(30),Reported BIT,ActionID INT,Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),Reader CHAR(40),UserID CHAR(40),UserName CHAR(40),Location CHAR(40),AdminName CHAR(40),AdminID CHAR(40),DoorID CHAR(20),DoorName CHAR(40),CardID CHAR(40),HistoryID BIGINT IDENTITY(1,1) CONSTRAINT PK_History PRIMARY KEY);");
                serverConn.ExecuteNonQuery("CREATE TABLE Networks (NetworkID BIGINT IDENTITY(1,1) CONSTRAINT PK_Networks PRIMARY KEY,Name CHAR(40),Type CHAR(10),IP CHAR(40),Port CHAR(40),Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40));");
                serverConn.ExecuteNonQuery("CREATE TABLE RecurringHolidays (HolidayID BIGINT IDENTITY(1,1) CONSTRAINT PK_RecurringHolidays PRIMARY KEY,Name CHAR(40),StartMonth CHAR(15),StartDate CHAR(2),StartTime CHAR(4),EndMonth CHAR(15),EndDate CHAR(2),EndTime CHAR(4));");
                serverConn.ExecuteNonQuery("CREATE TABLE Schedules (ScheduleName CHAR(35),ScheduleID BIGINT IDENTITY(1,1) CONSTRAINT PK_Schedules PRIMARY KEY,Interval1Start CHAR(4),Interval1End CHAR(4),Sun1 BIT,Mon1 BIT,Tue1 BIT,Wed1 BIT,Thu1 BIT,Fri1 BIT,Sat1 BIT,Hol1 BIT,Interval2Start CHAR(4),Interval2End CHAR(4),Sun2 BIT,Mon2 BIT,Tue2 BIT,Wed2 BIT,Thu2 BIT,Fri2 BIT,Sat2 BIT,Hol2 BIT,Interval3Start CHAR(4),Interval3End CHAR(4),Sun3 BIT,Mon3 BIT,Tue3 BIT,Wed3 BIT,Thu3 BIT,Fri3 BIT,Sat3 BIT,Hol3 BIT,Interval4Start CHAR(4),Interval4End CHAR(4),Sun4 BIT,Mon4 BIT,Tue4 BIT,Wed4 BIT,Thu4 BIT,Fri4 BIT,Sat4 BIT,Hol4 BIT,Interval5Start CHAR(4),Interval5End CHAR(4),Sun5 BIT,Mon5 BIT,Tue5 BIT,Wed5 BIT,Thu5 BIT,Fri5 BIT,Sat5 BIT,Hol5 BIT,Interval6Start CHAR(4),Interval6End CHAR(4),Sun6 BIT,Mon6 BIT,Tue6 BIT,Wed6 BIT,Thu6 BIT,Fri6 BIT,Sat6 BIT,Hol6 BIT,Interval7Start CHAR(4),Interval7End CHAR(4),Sun7 BIT,Mon7 BIT,Tue7 BIT,Wed7 BIT,Thu7 BIT,Fri7 BIT,Sat7 BIT,Hol7 BIT,Interval8Start CHAR(4),Interval8End CHAR(4),Sun8 BIT,Mon8 BIT,Tue8 BIT,Wed8 BIT,Thu8 BIT,Fri8 BIT,Sat8 BIT,Hol8 BIT);");
                // Keyed on DoorID, so a door can hold only one unlock schedule row.
                serverConn.ExecuteNonQuery("CREATE TABLE UnlockSchedules (DoorID CHAR(10) CONSTRAINT PK_UnlockSchedules PRIMARY KEY,DoorIndex CHAR(10),ScheduleID CHAR(10));");
                // Parameter is the key, so each parameter name can appear only once; the seed
                // inserts below rely on their names being distinct.
                serverConn.ExecuteNonQuery("CREATE TABLE DatabaseParameters (Parameter CHAR(100) CONSTRAINT PK_DatabaseParameters PRIMARY KEY,Value CHAR(200),Timestamp DATETIME);");
                serverConn.ExecuteNonQuery("CREATE TABLE EmailAlertsCards (AlertID BIGINT IDENTITY(1,1) CONSTRAINT PK_CardEmailAlerts PRIMARY KEY,CardID CHAR(500),Email CHAR(500),Comments CHAR(5000));");
                serverConn.ExecuteNonQuery("CREATE TABLE EmailAlertsCardholders (AlertID BIGINT IDENTITY(1,1) CONSTRAINT PK_CardholderEmailAlerts PRIMARY KEY,CardholderID CHAR(500),Email CHAR(500),Comments CHAR(5000));");
                serverConn.ExecuteNonQuery("CREATE TABLE EmailAlertsPINs (AlertID BIGINT IDENTITY(1,1) CONSTRAINT PK_PINsEmailAlerts PRIMARY KEY,PIN CHAR(500),Email CHAR(500),Comments CHAR(5000));");
                serverConn.ExecuteNonQuery("CREATE TABLE SMTPServerConfig (ServerID BIGINT IDENTITY(1,1) CONSTRAINT PK_ServerConfig PRIMARY KEY,ServerName CHAR(500),RequiresAuthentication BIT,UserName CHAR(500),Password CHAR(500),Port CHAR(25),EnableSSL BIT);");
                serverConn.ExecuteNonQuery("CREATE TABLE Fingerprints (FingerPrintID BIGINT IDENTITY(1,1) CONSTRAINT PK_Fingerprint PRIMARY KEY,FingerPosition CHAR(2),CardholderID CHAR(20),AccessLevel CHAR(50) NOT NULL,Template CHAR(1000),CreationDate DATETIME NOT NULL,Status CHAR(20),FingerExpires BIT,ExpirationDate DATETIME);");
                // AdminPassword is BINARY(36): a shorter value is padded with zero bytes, and
                // under default settings a longer one is rejected, which bounds what
                // CreateDBPassword may return for the administrator insert further down.
                serverConn.ExecuteNonQuery("CREATE TABLE Cardholders (FirstName CHAR(50),LastName CHAR(50),Initial CHAR(2),Address1 CHAR(40),Address2 CHAR(40),City CHAR(30),State CHAR(30),Country CHAR(50),Zip CHAR(20),Phone1 CHAR(20),Phone2 CHAR(20),PhoneCell CHAR(20),Company CHAR(60),Position CHAR(40),Department CHAR(40),Fax CHAR(20),Email CHAR(100),Web CHAR(100),Data1 CHAR(40),Data2 CHAR(40),Data3 CHAR(40),Data4 CHAR(40),Data5 CHAR(40),Data6 CHAR(40),Data7 CHAR(40),Data8 CHAR(40),Data9 CHAR(40),Data10 CHAR(40),Data11 CHAR(40),Data12 CHAR(40),Data13 CHAR(40),Data14 CHAR(40),Notes CHAR(6000),AdminBoolean BIT,AdminLogin CHAR(20),AdminPassword BINARY(36),AdminPermission CHAR(20),PIN CHAR(10),FPStatus CHAR(20),FPAccessLevel CHAR(50),FPExpirationDate DATETIME,FPsExpire bit,FPMode INT,Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),PhotoBoolean BIT,Photo IMAGE,ID BIGINT IDENTITY(1,1) CONSTRAINT PK_Cardholders PRIMARY KEY);");
                serverConn.CommitTransaction();
                // CREATE PROCEDURE must be the only statement in its batch, so each procedure gets
                // its own ExecuteNonQuery, and these run outside any explicit transaction. Each
                // Add procedure inserts one row and returns @@Identity, the last identity value
                // made in the session, through its OUTPUT parameter.
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddAccessLevel (@AccessLevelName char(35),@ID bigint OUTPUT) AS INSERT INTO AccessLevels (AccessLevelName) VALUES(@AccessLevelName) SELECT @ID = @@Identity RETURN;");
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddAccessLevelFP (@AccessLevelName char(35),@ID bigint OUTPUT) AS INSERT INTO AccessLevelsFP (AccessLevelName) VALUES(@AccessLevelName) SELECT @ID = @@Identity RETURN;");
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddCardholder (@FirstName char(50),@Lastname char(50),@Initial char(2),@Address1 char(40),@Address2 char(40),@City char(30),@State char(30),@Country char(50),@Zip char(20),@Phone1 Char(20),@Phone2 Char(20),@PhoneCell Char(20),@Company char(60),@Position char(40),@Department char(40),@Fax char(20),@Email char(40),@Web char(40),@Data1 char(40),@Data2 char(40),@Data3 char(40),@Data4 char(40),@Data5 char(40),@Data6 char(40),@Data7 char(40),@Data8 char(40),@Data9 char(40),@Data10 char(40),@Data11 char(40),@Data12 char(40),@Data13 char(40),@Data14 char(40),@Notes char(6000),@AdminLogin char(20),@AdminPassword BINARY(36),@AdminBoolean bit,@PhotoBoolean bit,@ID bigint OUTPUT) AS INSERT INTO Cardholders(FirstName,Lastname,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web,Data1,Data2,Data3,Data4,Data5,Data6,Data7,Data8,Data9,Data10,Data11,Data12,Data13,Data14,Notes,AdminLogin,AdminPassword,AdminBoolean,PhotoBoolean) VALUES(@FirstName,@Lastname,@Initial,@Address1,@Address2,@City,@State,@Country,@Zip,@Phone1,@Phone2,@PhoneCell,@Company,@Position,@Department,@Fax,@Email,@Web,@Data1,@Data2,@Data3,@Data4,@Data5,@Data6,@Data7,@Data8,@Data9,@Data10,@Data11,@Data12,@Data13,@Data14,@Notes,@AdminLogin,@AdminPassword,@AdminBoolean,@PhotoBoolean) SELECT @ID = @@Identity RETURN;");
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddDoor (@MediaType char(20),@DoorName char(40),@Property1 CHAR(40),@Property2 CHAR(40),@Property3 CHAR(40),@Property4 CHAR(40),@DoorNumber CHAR(10),@UnlockDelay CHAR(10),@DeviceID bigint,@DoorID bigint output) AS INSERT INTO Doors(MediaType,DoorName,Property1,Property2,Property3,Property4,DoorNumber,UnlockDelay,DeviceID) VALUES(@MediaType,@DoorName,@Property1,@Property2,@Property3,@Property4,@DoorNumber,@UnlockDelay,@DeviceID) SELECT @DoorID = @@Identity RETURN;");
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddDevice (@DeviceName char(40),@DeviceType char(40),@NetworkID char(12),@Property1 char(40),@Property2 char(40),@Property3 char(40),@Property4 char(40),@DeviceID BIGINT OUTPUT) AS INSERT INTO Devices(DeviceName,DeviceType,NetworkID,Property1,Property2,Property3,Property4) VALUES (@DeviceName,@DeviceType,@NetworkID,@Property1,@Property2,@Property3,@Property4) SELECT @DeviceID = @@Identity RETURN;");
                serverConn.ExecuteNonQuery("CREATE PROCEDURE AddNetwork (@Name CHAR(40),@Type CHAR(10),@IP CHAR(40),@Port CHAR(40),@Property1 CHAR(40),@Property2 CHAR(40),@Property3 CHAR(40),@Property4 CHAR(40),@NetworkID BIGINT OUTPUT) AS INSERT INTO Networks(Name,Type,IP,Port,Property1,Property2,Property3,Property4) VALUES (@Name,@Type,@IP,@Port,@Property1,@Property2,@Property3,@Property4) SELECT @NetworkID = @@Identity RETURN;");
                // Seed rows go in a second transaction so the parameter rows and the SMTP row are
                // committed together.
                serverConn.BeginTransaction();
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('Version','6.2.0');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('SyncInterval','0');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('PurgeInterval','0');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('PurgeTime','12:00');");
                // The current culture formats this value; in a custom format the colon is the
                // culture's time separator, so only the hyphens and the space are fixed
                // characters.
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('DatabaseLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('AccessLevelLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('CardholdersLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                // This format yields a one-letter AM/PM designator followed by the literal M, for
                // example 03/14/2024 2:05:09 PM, written in the invariant culture.
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('HardwareLastChange','" + DateTime.Now.ToString("MM/dd/yyyy h:mm:ss t", System.Globalization.CultureInfo.InvariantCulture) + "M');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('EventHolidaysLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('RecurringLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                serverConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('SchedulesLastChange','" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
                // Adds one SMTP row with an empty server name and port 587; SQL Server converts
                // the strings 'True' and 'False' to the BIT values 1 and 0.
                serverConn.ExecuteNonQuery("INSERT INTO SMTPServerConfig (ServerName,Port,RequiresAuthentication,EnableSSL) VALUES('','587','True','False');");
                serverConn.CommitTransaction();

                // The SMO connection is closed before the ADO.NET connection below opens.
                serverConn.Disconnect();

                // The base string already ends in a semicolon, so the catalog appends cleanly, for
                // example ...;Encrypt=False;Initial Catalog=Access;. Here the name is used as
                // given, without the bracket quoting applied in the T-SQL above.
                connectionstring += "Initial Catalog=" + databaseName + ";";

                // An exception thrown here skips the administrator insert and is printed by the
                // catch below.
                WriteConnectionStringToRegistry(connectionstring);


                Cryptography aesEnc = new Cryptography();
                // The byte array returned here is what gets stored in AdminPassword for the admin
                // login.
                byte[] adminPasswordEncrypted = aesEnc.CreateDBPassword("password");

                // The password bytes travel as a parameter, not inside the SQL text; the new row
                // gets AdminBoolean 1 and the login admin.
                string insert_sql = "INSERT INTO dbo.Cardholders(Firstname,Lastname,AdminBoolean,AdminLogin,AdminPassword) VALUES('Default','Admin',1,'admin',@Content)";

                using (SqlConnection cn = new SqlConnection(connectionstring))
                {
                    using (SqlCommand cmd = new SqlCommand(insert_sql, cn))
                    {
                        // Sent as VarBinary and converted into the BINARY(36) column on insert.
                        cmd.Parameters.Add("@Content", System.Data.SqlDbType.VarBinary).Value = adminPasswordEncrypted;

                        cn.Open();
                        cmd.ExecuteNonQuery();
                        cn.Close();
                    }
                }


                // Only the first string is written; the second is passed as a format argument, and
                // the text has no placeholder for it.
                System.Console.WriteLine("Database creation complete.\r\rThe database connection string was also saved in the Windows registry.", "Action Completed");
            }
            catch (Exception ex)
            {
                // ex.ToString includes the exception type, its message and the stack trace.
                System.Console.WriteLine("Error" + ex.ToString());
            }


        }

        /// <summary>
        /// Wraps a name in square brackets and doubles every closing bracket inside it, so the
        /// whole name reads as one identifier; for example ab]c becomes [ab]]c]. Null is treated as
        /// an empty string.
        /// </summary>
        private static string QuoteIdentifier(string name)
        {
            return "[" + (name ?? string.Empty).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Writes the connection string under HKLM in the 64-bit view, so a 32-bit process writes
        /// to the same key a 64-bit server reads. This needs administrator rights; a failure goes to
        /// the caller.
        /// </summary>
        public static void WriteConnectionStringToRegistry(string ConnectionString)
        {
            // The catch only rethrows, which keeps the original stack trace for the caller.
            try
            {
                // Open the HKEY_LOCAL_MACHINE base key in the 64-bit registry view
                using (Microsoft.Win32.RegistryKey localMachineKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64))
                {
                    // Open the product key if it exists, else create a new one
                    using (Microsoft.Win32.RegistryKey companyKey = localMachineKey.CreateSubKey(@"SOFTWARE\HMSSERVER", true))
                    {
                        // Set connection string value in the product key
                        companyKey.SetValue("ConnectionString", ConnectionString, Microsoft.Win32.RegistryValueKind.String);
                        companyKey.Close();
                    }
                }
            }
            catch (Exception)
            {
                // CreateDatabase reports the failure in place of its success message.
                throw;
            }
        }
    }
}
