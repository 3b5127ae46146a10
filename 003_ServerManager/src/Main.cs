/*
 * Provides a Windows Forms setup tool that builds a SQL Server connection string from the form's
 * server, database, authentication and login fields. It uses that string to test the connection,
 * create or drop the application database, and store the string under HKEY_LOCAL_MACHINE.
 * GenerateConnectionString is the hub: every database operation and every field-change handler
 * calls it, leaving out the catalog for server-level work and including it for work inside the
 * database. Creation runs the schema, stored procedures, seed parameters and a default admin login
 * in a fixed order, then saves the string. Other handlers start, stop, restart or query one
 * Windows service, and a salted SHA-1 routine checks stored admin passwords.
 */
using System;
using System.Data;
using System.Drawing;
using System.Data.SqlClient;
using System.ServiceProcess; 
using System.Windows.Forms;
using System.Linq;
using System.Text;
using System.Collections.Generic;
using Microsoft.SqlServer.Management.Common;
using Microsoft.Win32;

namespace Server_Manager
{
	/// <summary>
	/// Main form. InitializeComponent wires its buttons and menu items to the handlers below. It
	/// keeps no state besides its controls, so every operation rereads the current field values.
	/// </summary>
	public class Main : Form
	{
		private System.ComponentModel.IContainer components;
		internal Button Button7;
		internal MenuItem MenuItem33;
		internal MenuItem MenuItem38;
		internal MenuItem MenuItem40;
		internal MenuItem MenuItem41;
		internal MenuItem MenuItem42;
		internal MenuItem MenuItem43;
		internal MenuItem MenuItem44;
		internal MenuItem MenuItem26;
		internal MenuItem MenuItem45;
		internal MenuItem MenuItem6;
		internal MenuItem MenuItem24;
		internal MenuItem MenuItem25;
		internal MenuItem MenuItem7;
		internal Button Button8;
		internal MenuItem MenuItem9;
		/// <summary>
		/// Read-only box showing the masked connection string. The field-change handlers rewrite it
		/// after every edit.
		/// </summary>
		internal TextBox GeneratedConnectionString;
		internal GroupBox GroupBox1;
		/// <summary>
		/// Raw password. GenerateConnectionString trims it and inserts it as typed unless masking
		/// is requested.
		/// </summary>
		internal TextBox Password;
		internal Label PasswordLabel;
		internal TextBox Login;
		internal Label LoginLabel;
		/// <summary>
		/// Only this radio button's Checked state picks SQL login over integrated security in
		/// GenerateConnectionString. The designer starts it checked.
		/// </summary>
		internal RadioButton SQLServerAuthentication;
		internal RadioButton WindowsAuthentication;
		internal Button Button5;
		/// <summary>
		/// Server or instance name, trimmed on both ends and written as Data Source or Server.
		/// </summary>
		internal TextBox ServerName;
		internal Label Label1;
		/// <summary>
		/// Target database name. Creation, deletion and the existence check all read it, and it
		/// becomes Initial Catalog when a caller asks for the catalog.
		/// </summary>
		internal TextBox DatabaseName;
		internal Label Label2;
		internal Button Button6;
		internal Button Button4;
		internal Button Button3;
		internal Button Button2;
		internal Button Button1;
		internal Button CreatDatabase;
		internal MenuItem MenuItem8;
		internal MenuItem MenuItem29;
		internal MenuItem MenuItem48;
		internal MenuItem MenuItem46;
		internal MenuItem MenuItem27;
		internal MenuItem MenuItem30;
		internal MenuItem MenuItem51;
		internal MenuItem MenuItem28;
		internal MenuItem MenuItem14;
		internal MenuItem MenuItem15;
		internal MenuItem MenuItem4;
		internal MenuItem MenuItem20;
		internal MenuItem MenuItem3;
		internal MenuItem MenuItem53;
		internal MenuItem MenuItem1;
		internal MenuItem MenuItem10;
		internal MenuItem MenuItem5;
		internal MenuItem MenuItem55;
		internal MainMenu MainMenu1;
		internal MenuItem MenuItem16;
		internal MenuItem MenuItem17;
		internal MenuItem MenuItem54;
		internal MenuItem MenuItem22;
		internal MenuItem MenuItem11;
		internal MenuItem MenuItem2;
		internal MenuItem MenuItem56;
		internal MenuItem MenuItem57;
		internal MenuItem MenuItem52;
		internal MenuItem MenuItem21;
		internal MenuItem MenuItem50;
		internal MenuItem MenuItem18;
		internal MenuItem ActivationMenuItem;
		internal MenuItem MenuItem32;
		internal MenuItem MenuItem31;
		/// <summary>
		/// Hidden button whose click runs the password column conversion through Button9_Click.
		/// </summary>
		private Button button9;

		/// <summary>
		/// Order matters here. The controls must exist before ParseExistingConnectionString writes
		/// into them, and each field it sets fires its change handler, which refreshes
		/// GeneratedConnectionString.
		/// </summary>
		public Main()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//
			// Find the SQLServer settings in the registry and try to parse the connection string
			//
			ParseExistingConnectionString();

			//
			// Add the app version to the title bar
			//
			this.Text = this.Text + " " + Application.ProductVersion;

			//
			// Set the focus to the database login box
			//
			Login.Focus();
		}

		/// <summary>
		/// Wraps a name in square brackets and doubles any closing bracket, so the name stays one
		/// identifier when pasted into the statements below; for example a]b becomes [a]]b]. A null
		/// name makes Replace throw.
		/// </summary>
		private static string QuoteName(string name)
		{
			return "[" + name.Replace("]", "]]") + "]";
		}

		/// <summary>
		/// Drops the database over a server-level connection, because DROP DATABASE fails while a
		/// session, this one included, is using that database. Returns true after both statements
		/// run; any failure shows the exception text plus a hint and returns false.
		/// </summary>
		public bool DeleteDatabase(String DatabaseName)
		{
			ServerConnection dbServerConn = new ServerConnection();
			dbServerConn.ConnectionString = GenerateConnectionString(false,false);

			try
			{
				dbServerConn.Connect();
				
				//Execute SQL with the ExecuteNonQuery function of the Connection
				dbServerConn.ExecuteNonQuery("ALTER DATABASE " + QuoteName(DatabaseName.TrimEnd()) + " SET SINGLE_USER WITH ROLLBACK IMMEDIATE;");
				// This runs after the switch to single-user mode, which ends other sessions and
				// rolls back their open work. Without that switch the drop fails while anyone is
				// connected.
				dbServerConn.ExecuteNonQuery("DROP DATABASE " + QuoteName(DatabaseName.TrimEnd()) + ";");

				//Disconnect
				dbServerConn.Disconnect();
				// Both callers show a second message when this returns true, so a successful
				// delete shows two boxes.
				MessageBox.Show("Database deleted.","Action Completed");
				return true;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
				MessageBox.Show("There was a problem deleting the database.  Check your connection and permissions and try again.", "Error");
			}
    
			return false;
		}

		/// <summary>
		/// Probes the server without a catalog, so it succeeds even when the target database does
		/// not exist yet. Reading ServerVersion confirms that the session answers. Any exception,
		/// from bad credentials to an unreachable host, yields false, and the cause is not
		/// reported.
		/// </summary>
		public bool TryDatabaseConnection()
		{
			try
			{
				ServerConnection dbServerConn = new ServerConnection();
					dbServerConn.ConnectionString = GenerateConnectionString(false,false);
    
					dbServerConn.Connect();
    
    				String version = dbServerConn.ServerVersion.ToString();
    
					dbServerConn.Disconnect();
			}
			catch (Exception)
			{
				return false;
			}

			//If we made it here, it must have connected OK!
			return true;
		}

		/// <summary>
		/// Asks sys.databases about the name in DatabaseName, passed as a parameter, over a
		/// server-level connection. Returns true only when a row comes back with a positive id. A
		/// missing row, a non-numeric value, or any connection or query failure all give false, so
		/// callers cannot tell an absent database from an unreachable server.
		/// </summary>
		private bool IsdatabasePresent()
		{
    
			string Query;
			bool Result = false;
			try
			{
				// Declared outside the using statement and then handed to it; the using still
				// disposes it on every path.
				SqlConnection TORRELIO_Sql_conn = new SqlConnection(GenerateConnectionString(false,false));

				// This query looks up the id of the database with the given name
				Query = "SELECT database_id FROM sys.databases WHERE Name = @Name";
        
				using (TORRELIO_Sql_conn)
				using (SqlCommand cmd = new SqlCommand(Query, TORRELIO_Sql_conn))
				{
					// The name is trimmed on both ends here, while the create and drop paths trim
					// only the end, so a name with leading spaces is looked up without them.
					cmd.Parameters.AddWithValue("@Name", DatabaseName.Text.Trim());
					TORRELIO_Sql_conn.Open();

					// ExecuteScalar returns null when no row matches, which leaves found at 0.
					object obj = cmd.ExecuteScalar();

					int found = 0;
					if (obj != null)
						int.TryParse(obj.ToString(), out found);

					TORRELIO_Sql_conn.Close();

					// Database ids start at 1, so any existing database, master included, gives
					// true.
					Result = (found > 0);
				}
			}
			catch (Exception)
			{
				Result = false;
			}
			return Result;
		}

		/// <summary>
		/// CreateSubKey opens the key under HKEY_LOCAL_MACHINE\SOFTWARE if it exists, or creates it
		/// if not. Writing there normally needs administrative rights. Any failure is rethrown, so
		/// callers must expect an exception.
		/// </summary>
		private void WriteConnectionStringToRegistry(String ConnectionString)
		{
			try
			{
				RegistryKey regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", true);
					regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\HMSSERVER");
					// The value is stored as a registry string and replaces any earlier value.
					regKey.SetValue("ConnectionString", ConnectionString, RegistryValueKind.String);
					regKey.Close();
			}
			catch (Exception)
			{
				// The failure reaches the caller, so no success message follows it.
				throw;
			}
		}

		/// <summary>
		/// Returns the saved string trimmed, or a fixed local-instance default when the value is
		/// absent. The key is opened writable. If it is missing, OpenSubKey returns null and the
		/// chained GetValue throws, so the catch returns the same default; a denied open also lands
		/// there.
		/// </summary>
		private String ReadConnectionStringFromRegistry()
		{
			try
			{
				Object RegObject = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\HMSSERVER", true).GetValue("ConnectionString", "Data Source=.\\SQLExpress;Integrated Security=SSPI;Initial Catalog=Melveza;");
				return RegObject.ToString().Trim();
			}
			catch (Exception)
			{
				return "Data Source=.\\SQLExpress;Integrated Security=SSPI;Initial Catalog=Melveza;";
			}
		}

		/// <summary>
		/// Builds the database in a fixed order: create and select it, create the tables in one
		/// transaction, add the stored procedures, seed the parameters in a second transaction,
		/// save the connection string, then insert the default admin. Any exception jumps to the
		/// catch and leaves in place whatever already ran, which is why the message asks for a
		/// delete before retrying.
		/// </summary>
		private void CreateDatabaseV60()
		{
			ServerConnection dbServerConn = new ServerConnection();
			dbServerConn.ConnectionString = GenerateConnectionString(false,false);

			try
			{
				dbServerConn.Connect();
				
				//Execute SQL with the ExecuteNonQuery function of the Connection
				dbServerConn.ExecuteNonQuery("CREATE DATABASE " + QuoteName(DatabaseName.Text.TrimEnd()) + " COLLATE SQL_Latin1_General_CP1_CI_AS;");
				// USE makes the new database current for this session, so the unqualified table
				// names below land in it. CREATE DATABASE above runs first and outside any
				// transaction because SQL Server rejects it inside one.
				dbServerConn.ExecuteNonQuery("USE " + QuoteName(DatabaseName.Text.TrimEnd()) + ";");

				//Create the database
				dbServerConn.BeginTransaction();
						// All seventeen tables get a primary key, either a BIGINT IDENTITY or a
						// natural key. Link columns such as DoorID and ScheduleID are plain CHAR
						// or INT columns with no FOREIGN KEY constraints.
						dbServerConn.ExecuteNonQuery("CREATE TABLE AccessLevelMatrix (AccessLevelID CHAR(35) NOT NULL, DoorID CHAR(35), DoorName CHAR(35),ScheduleID CHAR(35),ScheduleName CHAR(35),EntryID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevelMatrix PRIMARY KEY);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE AccessLevels (AccessLevelName CHAR(35),ID BIGINT IDENTITY(1,1) CONSTRAINT PK_AccessLevels PRIMARY KEY);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE Cards (CardID CHAR(40) NOT NULL CONSTRAINT PK_Cards PRIMARY KEY,CardholderID CHAR(40) NOT NULL,AccessLevel CHAR(50) NOT NULL,CreationDate DATETIME NOT NULL,Status CHAR(20),CardExpires BIT,ExpirationDate DATETIME,PanicModeSetCard BIT,PanicModeResetCard BIT);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE Devices (Enabled bit,DeviceName CHAR(40),DeviceType CHAR(40),NetworkID CHAR(10),Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),DeviceID BIGINT IDENTITY(1,1) CONSTRAINT PK_Devices PRIMARY KEY);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE Doors (DoorID BIGINT IDENTITY(1,1) CONSTRAINT PK_Doors PRIMARY KEY,DoorName CHAR(40),Property1 CHAR(40),DPSStatus CHAR(5),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),DoorNumber CHAR(10),UnlockDelay CHAR(10),DeviceID INT,MediaType CHAR(20));");
						dbServerConn.ExecuteNonQuery("CREATE TABLE EventHolidays (HolidayID BIGINT IDENTITY(1,1) CONSTRAINT PK_EventHolidays PRIMARY KEY,Name CHAR(40),StartDate DATETIME, EndDate DATETIME);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE FieldNameConversions (FieldName CHAR(50),FieldNumber INT CONSTRAINT PK_FieldNameConversions PRIMARY KEY);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE History (Timestamp DATETIME,HardwareTimestamp DATETIME,Message CHAR(200),LogType CHAR(30),Reported BIT,ActionID INT,Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),Reader CHAR(40),UserID CHAR(40),UserName CHAR(40),Location CHAR(40),AdminName CHAR(40),AdminID CHAR(40),DoorID CHAR(20),DoorName CHAR(40),CardID CHAR(40),HistoryID BIGINT IDENTITY(1,1) CONSTRAINT PK_History PRIMARY KEY);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE Networks (NetworkID BIGINT IDENTITY(1,1) CONSTRAINT PK_Networks PRIMARY KEY,Name CHAR(40),Type CHAR(10),IP CHAR(40),Port CHAR(40),Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40));");
						dbServerConn.ExecuteNonQuery("CREATE TABLE RecurringHolidays (HolidayID BIGINT IDENTITY(1,1) CONSTRAINT PK_RecurringHolidays PRIMARY KEY,Name CHAR(40),StartMonth CHAR(15),StartDate CHAR(2),StartTime CHAR(4),EndMonth CHAR(15),EndDate CHAR(2),EndTime CHAR(4));");
						// Schedules holds eight fixed interval slots. Each slot has a start and an
						// end as four-character text, one bit per weekday, and one holiday bit.
						dbServerConn.ExecuteNonQuery("CREATE TABLE Schedules (ScheduleName CHAR(35),ScheduleID BIGINT IDENTITY(1,1) CONSTRAINT PK_Schedules PRIMARY KEY,Interval1Start CHAR(4),Interval1End CHAR(4),Sun1 BIT,Mon1 BIT,Tue1 BIT,Wed1 BIT,Thu1 BIT,Fri1 BIT,Sat1 BIT,Hol1 BIT,Interval2Start CHAR(4),Interval2End CHAR(4),Sun2 BIT,Mon2 BIT,Tue2 BIT,Wed2 BIT,Thu2 BIT,Fri2 BIT,Sat2 BIT,Hol2 BIT,Interval3Start CHAR(4),Interval3End CHAR(4),Sun3 BIT,Mon3 BIT,Tue3 BIT,Wed3 BIT,Thu3 BIT,Fri3 BIT,Sat3 BIT,Hol3 BIT,Interval4Start CHAR(4),Interval4End CHAR(4),Sun4 BIT,Mon4 BIT,Tue4 BIT,Wed4 BIT,Thu4 BIT,Fri4 BIT,Sat4 BIT,Hol4 BIT,Interval5Start CHAR(4),Interval5End CHAR(4),Sun5 BIT,Mon5 BIT,Tue5 BIT,Wed5 BIT,Thu5 BIT,Fri5 BIT,Sat5 BIT,Hol5 BIT,Interval6Start CHAR(4),Interval6End CHAR(4),Sun6 BIT,Mon6 BIT,Tue6 BIT,Wed6 BIT,Thu6 BIT,Fri6 BIT,Sat6 BIT,Hol6 BIT,Interval7Start CHAR(4),Interval7End CHAR(4),Sun7 BIT,Mon7 BIT,Tue7 BIT,Wed7 BIT,Thu7 BIT,Fri7 BIT,Sat7 BIT,Hol7 BIT,Interval8Start CHAR(4),Interval8End CHAR(4),Sun8 BIT,Mon8 BIT,Tue8 BIT,Wed8 BIT,Thu8 BIT,Fri8 BIT,Sat8 BIT,Hol8 BIT);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE UnlockSchedules (DoorID CHAR(10) CONSTRAINT PK_UnlockSchedules PRIMARY KEY,DoorIndex CHAR(10),ScheduleID CHAR(10));");
						dbServerConn.ExecuteNonQuery("CREATE TABLE DatabaseParameters (Parameter CHAR(100) CONSTRAINT PK_DatabaseParameters PRIMARY KEY,Value CHAR(200),Timestamp DATETIME);");
						dbServerConn.ExecuteNonQuery("CREATE TABLE EmailAlertsCards (AlertID BIGINT IDENTITY(1,1) CONSTRAINT PK_CardEmailAlerts PRIMARY KEY,CardID CHAR(500),Email CHAR(500),Comments CHAR(5000));");
						dbServerConn.ExecuteNonQuery("CREATE TABLE EmailAlertsCardholders (AlertID BIGINT IDENTITY(1,1) CONSTRAINT PK_CardholderEmailAlerts PRIMARY KEY,CardholderID CHAR(500),Email CHAR(500),Comments CHAR(5000));");
						dbServerConn.ExecuteNonQuery("CREATE TABLE SMTPServerConfig (ServerID BIGINT IDENTITY(1,1) CONSTRAINT PK_ServerConfig PRIMARY KEY,ServerName CHAR(500),RequiresAuthentication BIT,UserName CHAR(500),Password CHAR(500),Port CHAR(25),EnableSSL BIT);");
						// Cardholders also serves as the admin login table through AdminBoolean,
						// AdminLogin and the fixed-width BINARY(36) AdminPassword; SQL Server
						// right-pads shorter binary values with zero bytes.
						dbServerConn.ExecuteNonQuery("CREATE TABLE Cardholders (FirstName CHAR(50),LastName CHAR(50),Initial CHAR(2),Address1 CHAR(40),Address2 CHAR(40),City CHAR(30),State CHAR(30),Country CHAR(50),Zip CHAR(20),Phone1 CHAR(20),Phone2 CHAR(20),PhoneCell CHAR(20),Company CHAR(60),Position CHAR(40),Department CHAR(40),Fax CHAR(20),Email CHAR(100),Web CHAR(100),Data1 CHAR(40),Data2 CHAR(40),Data3 CHAR(40),Data4 CHAR(40),Data5 CHAR(40),Data6 CHAR(40),Data7 CHAR(40),Data8 CHAR(40),Data9 CHAR(40),Data10 CHAR(40),Data11 CHAR(40),Data12 CHAR(40),Data13 CHAR(40),Data14 CHAR(40),Notes CHAR(6000),AdminBoolean BIT,AdminLogin CHAR(20),AdminPassword BINARY(36),AdminPermission CHAR(20),PIN CHAR(10),FPStatus CHAR(20),FPAccessLevel CHAR(50),FPExpirationDate DATETIME,FPsExpire bit,FPMode INT,Property1 CHAR(40),Property2 CHAR(40),Property3 CHAR(40),Property4 CHAR(40),PhotoBoolean BIT,Photo IMAGE,ID BIGINT IDENTITY(1,1) CONSTRAINT PK_Cardholders PRIMARY KEY);");
				// Commits all seventeen tables as one unit before the procedures that insert into
				// them are created.
				dbServerConn.CommitTransaction();
					
				// CREATE PROCEDURE must be the only statement in its batch, so each procedure is
				// sent as its own call. Each one inserts a row and returns the new key from
				// @@Identity through its OUTPUT parameter.
				dbServerConn.ExecuteNonQuery("CREATE PROCEDURE AddAccessLevel (@AccessLevelName char(35),@ID bigint OUTPUT) AS INSERT INTO AccessLevels (AccessLevelName) VALUES(@AccessLevelName) SELECT @ID = @@Identity RETURN;");
				dbServerConn.ExecuteNonQuery("CREATE PROCEDURE AddCardholder (@FirstName char(50),@Lastname char(50),@Initial char(2),@Address1 char(40),@Address2 char(40),@City char(30),@State char(30),@Country char(50),@Zip char(20),@Phone1 Char(20),@Phone2 Char(20),@PhoneCell Char(20),@Company char(60),@Position char(40),@Department char(40),@Fax char(20),@Email char(40),@Web char(40),@Data1 char(40),@Data2 char(40),@Data3 char(40),@Data4 char(40),@Data5 char(40),@Data6 char(40),@Data7 char(40),@Data8 char(40),@Data9 char(40),@Data10 char(40),@Data11 char(40),@Data12 char(40),@Data13 char(40),@Data14 char(40),@Notes char(6000),@AdminLogin char(20),@AdminPassword BINARY(36),@AdminBoolean bit,@PhotoBoolean bit,@ID bigint OUTPUT) AS INSERT INTO Cardholders(FirstName,Lastname,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web,Data1,Data2,Data3,Data4,Data5,Data6,Data7,Data8,Data9,Data10,Data11,Data12,Data13,Data14,Notes,AdminLogin,AdminPassword,AdminBoolean,PhotoBoolean) VALUES(@FirstName,@Lastname,@Initial,@Address1,@Address2,@City,@State,@Country,@Zip,@Phone1,@Phone2,@PhoneCell,@Company,@Position,@Department,@Fax,@Email,@Web,@Data1,@Data2,@Data3,@Data4,@Data5,@Data6,@Data7,@Data8,@Data9,@Data10,@Data11,@Data12,@Data13,@Data14,@Notes,@AdminLogin,@AdminPassword,@AdminBoolean,@PhotoBoolean) SELECT @ID = @@Identity RETURN;");
				dbServerConn.ExecuteNonQuery("CREATE PROCEDURE AddDoor (@MediaType char(20),@DoorName char(40),@Property1 CHAR(40),@Property2 CHAR(40),@Property3 CHAR(40),@Property4 CHAR(40),@DoorNumber CHAR(10),@UnlockDelay CHAR(10),@DeviceID bigint,@DoorID bigint output) AS INSERT INTO Doors(MediaType,DoorName,Property1,Property2,Property3,Property4,DoorNumber,UnlockDelay,DeviceID) VALUES(@MediaType,@DoorName,@Property1,@Property2,@Property3,@Property4,@DoorNumber,@UnlockDelay,@DeviceID) SELECT @DoorID = @@Identity RETURN;");
				dbServerConn.ExecuteNonQuery("CREATE PROCEDURE AddDevice (@DeviceName char(40),@DeviceType char(40),@NetworkID char(10),@Property1 char(40),@Property2 char(40),@Property3 char(40),@Property4 char(40),@DeviceID BIGINT OUTPUT) AS INSERT INTO Devices(DeviceName,DeviceType,NetworkID,Property1,Property2,Property3,Property4) VALUES (@DeviceName,@DeviceType,@NetworkID,@Property1,@Property2,@Property3,@Property4) SELECT @DeviceID = @@Identity RETURN;");
				dbServerConn.ExecuteNonQuery("CREATE PROCEDURE AddNetwork (@Name CHAR(40),@Type CHAR(10),@IP CHAR(40),@Port CHAR(40),@Property1 CHAR(40),@Property2 CHAR(40),@Property3 CHAR(40),@Property4 CHAR(40),@NetworkID BIGINT OUTPUT) AS INSERT INTO Networks(Name,Type,IP,Port,Property1,Property2,Property3,Property4) VALUES (@Name,@Type,@IP,@Port,@Property1,@Property2,@Property3,@Property4) SELECT @NetworkID = @@Identity RETURN;");
						
				// Seeds DatabaseParameters in a second transaction. It writes the Version row that
				// DatabaseVersion later reads, zero intervals, a purge time, and one last-change
				// timestamp per area, all taken from the local clock at this moment.
				dbServerConn.BeginTransaction();
						//Add the database parameters
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('Version','6.2.0');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('SyncInterval','0');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('PurgeInterval','0');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Value) VALUES('PurgeTime','12:00');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('DatabaseLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('AccessLevelLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('CardholdersLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						// This row uses a different pattern. The invariant "t" specifier gives
						// only the first letter of the AM/PM designator, and the M appended after
						// the format call completes it, so 15:05:09 is written as 3:05:09 P
						// followed by M, that is PM.
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('HardwareLastChange','" + System.DateTime.Now.ToString("MM/dd/yyyy h:mm:ss t", System.Globalization.CultureInfo.InvariantCulture) + "M');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('EventHolidaysLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('RecurringLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						dbServerConn.ExecuteNonQuery("INSERT INTO DatabaseParameters (Parameter,Timestamp) VALUES('SchedulesLastChange','" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "');");
						// Seeds one SMTP row with an empty server name and port 587. SQL Server
						// converts the strings 'True' and 'False' to bit values 1 and 0.
						dbServerConn.ExecuteNonQuery("INSERT INTO SMTPServerConfig (ServerName,Port,RequiresAuthentication,EnableSSL) VALUES('','587','True','False');");
				dbServerConn.CommitTransaction();
				//Disconnect
				dbServerConn.Disconnect();

				//Put the new connection string in the registry
				WriteConnectionStringToRegistry(GenerateConnectionString(false,true));

				//Encrypt the login record with a default password
				//and insert it into the database
				Cryptography crypto = new Cryptography();
				// Hashes the fixed default password into the byte array that is stored in
				// AdminPassword.
				byte[] AdminPass = crypto.CreateDBPassword("password");

				//Insert the admin login that goes with the default password
				string Statement1 = "INSERT INTO dbo.Cardholders(Firstname,Lastname,AdminBoolean,AdminLogin,AdminPassword) VALUES('Default','Admin',1,'admin',@Content)";
						
				// Uses a fresh connection with Initial Catalog set, since the server-level session
				// above is closed. The hash goes in as a VarBinary parameter rather than as SQL
				// text.
				using (SqlConnection Conn1 = new SqlConnection(GenerateConnectionString(false,true)))
				using (SqlCommand Command = new SqlCommand(Statement1, Conn1))
				{
					Command.Parameters.Add("@Content", SqlDbType.VarBinary).Value = AdminPass;
					Conn1.Open();
					Command.ExecuteNonQuery();
					Conn1.Close();
				}

				MessageBox.Show("Database creation complete.\r\rThe database connection string was also saved in the Windows registry.","Action Completed");
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
				MessageBox.Show("Error during creation of database.  Please delete the current database and try to build the database again.", "Error");
			}
		}

		/// <summary>
		/// Windows authentication writes Integrated Security=True with Data Source, and ignores the
		/// login, the password and hiddenPassword. SQL authentication writes Server, User Id and
		/// Password, masked when hiddenPassword is true. IncludeInitialCatalog false gives a
		/// server-level string for probing, creating and dropping; true targets the database.
		/// Example: server .\x, login sa, password abc, both flags true gives Integrated
		/// Security=False;Server=.\x;User Id=sa;Password=***;Initial
		/// Catalog=&lt;name&gt;;Encrypt=False;
		/// </summary>
		public string GenerateConnectionString(bool hiddenPassword, bool IncludeInitialCatalog)
		{
			//Look at the select control to see what type to generate
			String ConnectionString;
			String PasswordHidden;
			String Password = this.Password.Text.Trim();

			String asteriks = string.Empty;
			// Builds one asterisk per character of the trimmed password, so abc gives ***. The
			// preview then shows the password's length but not its content.
			for (int i = 1, loopTo = Password.Length; i <= loopTo; i++)
				asteriks += "*";

			// Only the SQL Server button is tested, so when it is unchecked integrated security is
			// used, whatever the other button shows.
			if (!SQLServerAuthentication.Checked)
			{
				ConnectionString = "Integrated Security=True;Data Source=" + this.ServerName.Text.Trim() + (IncludeInitialCatalog ? ";Initial Catalog=" + DatabaseName.Text.TrimEnd() : "") + ";Encrypt=False;";
			}
			else
			{
				if (hiddenPassword == true)
				{
					//We are displaying the connection string on the screen, so hide the password characters
					if (IncludeInitialCatalog)
					{
						ConnectionString = "Integrated Security=False;Server=" + ServerName.Text.Trim() + ";User Id=" + Login.Text.TrimEnd() + ";Password=" + asteriks + ";Initial Catalog=" + DatabaseName.Text.TrimEnd() + ";Encrypt=False;";
					}
					else
					{
				        ConnectionString = "Integrated Security=False;Server=" + ServerName.Text.Trim() + ";User Id=" + Login.Text.TrimEnd() + ";Password=" + asteriks + ";Encrypt=False;";
					}
				}
				else
				{
					//We are using the connection string within the program
					if (IncludeInitialCatalog)
					{
						ConnectionString = "Integrated Security=False;Server=" + ServerName.Text.Trim() + ";User Id=" + Login.Text.TrimEnd() + ";Password=" + Password + ";Initial Catalog=" + DatabaseName.Text.TrimEnd() + ";Encrypt=False;";
					}
					else
					{
				        ConnectionString = "Integrated Security=False;Server=" + ServerName.Text.Trim() + ";User Id=" + Login.Text.TrimEnd() + ";Password=" + Password + ";Encrypt=False;";
					}
				}
			}
			return ConnectionString;
		}

		private void CloseButton_Click(object sender, EventArgs e)
		{
			//
			// Close the program
			//
			Close();
		}
    
		/// <summary>
		/// Probes with TryDatabaseConnection, then opens a second server-level connection only to
		/// read the version for the message. That second connect is outside any try, so a failure
		/// there after a good probe leaves the handler as an exception.
		/// </summary>
		private void TestConnection_Click(object sender, EventArgs e)
		{
			//
			// This code shows the "Wait cursor", and allows the cursor in the
			// current textbox to continue to blink during the time occupied
			// by the open database connection.
			//
			Application.DoEvents();

			//
			// Test the database connection
			//
			if (TryDatabaseConnection())
			{
				ServerConnection dbServerConn = new ServerConnection();
					dbServerConn.ConnectionString = GenerateConnectionString(false,false);

					dbServerConn.Connect();
    
    				String version = dbServerConn.ServerVersion.ToString();
    
					dbServerConn.Disconnect();
    
				MessageBox.Show("A successful connection was made to the database." + "\r\r" + "SQL Server Version:" + version, "Database Connection Test");
			}
			else
				MessageBox.Show("A connection could not be made to the database.  Please check your parameters.","Database Connection Test");

		}

		/// <summary>
		/// Creates the database only after two checks: the server must answer, and
		/// IsdatabasePresent must report no database of that name. That check also returns false
		/// when its query fails, so creation can still be attempted then, and CreateDatabaseV60
		/// reports its own error.
		/// </summary>
		private void CreateDatabase_Click(object sender, EventArgs e)
		{
			//
			// This code shows the "Wait cursor", and allows the cursor in the
			// current textbox to continue to blink during the time occupied
			// by the open database connection.
			//
			Application.DoEvents();

			//
			// Create the database
			//
			// First check the dbms connection
			if (TryDatabaseConnection() == false)
			{
				MessageBox.Show("A connection could not be made to the database server.  Please check your parameters.","Error");
				return;
			}

			// Then check if the database exists on the server
			if (IsdatabasePresent() == false)
			{
				//Right now we only create version 6.0 - other versions are removed because they are too old
				CreateDatabaseV60();
			}
			else
			{
				MessageBox.Show("The database name is already on the server so another database with the same name can not be created.","Error");
			}
		}

		/// <summary>
		/// Guards the drop behind the server probe, the existence check, and a Yes/No confirmation
		/// from the Visual Basic MsgBox helper; only Yes proceeds.
		/// </summary>
		private void DeleteDatabase_Click(object sender, EventArgs e)
		{
			//
			// First, make sure there is a connection to the database server
			//
			if (!TryDatabaseConnection())
			{
				MessageBox.Show("A connection could not be made to the database server.  Please check your parameters.", "Error");
				return;
			}
			else
			{
				//
				// Second, make sure the database is on the server
				//
				if (IsdatabasePresent() == false)
				{
					MessageBox.Show("The database is not on the server or is unavailable, so delete action can not occur.", "Error");
				}
				else
				{
					//
					// Delete the database, only after verifying that the user want's to delete it
					//
					if (Microsoft.VisualBasic.Interaction.MsgBox("Deleting the database is very destructive, and will cause you to loose all of your data.  Make a backup of your database before deleting it.\r\rAre you really sure you want to delete your database?", Microsoft.VisualBasic.MsgBoxStyle.YesNo, "Delete Database Confirmation") == Microsoft.VisualBasic.MsgBoxResult.Yes)
					{
						Application.DoEvents();
    
						//
						// This code shows the "Wait cursor", and allows the cursor in the
						// current textbox to continue to blink during the time occupied
						// by the open database connection.
						//
						if (DeleteDatabase(DatabaseName.Text.TrimEnd()))
						{
							MessageBox.Show("Database has been deleted.","Action Completed");
						}
					}
				}
			}
		}

		/// <summary>
		/// Starts the service only when it is Stopped. Any other state, including StartPending or
		/// Paused, is reported as already started. WaitForStatus polls for up to 10 seconds and
		/// throws TimeoutException if Running is not reached. Other errors, such as the service not
		/// being installed, surface when Status is read and go to the outer catch.
		/// </summary>
		private void StartTORRELIOServer_Click(object sender, EventArgs e)
		{
			try
			{
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Stopped)
				{
					//... the start is not immediate, so wait until the service has fully started ...
					ctrl.Start();
					var timeout = TimeSpan.FromSeconds(10);
					try
					{
						ctrl.WaitForStatus(ServiceControllerStatus.Running, timeout);
						MessageBox.Show("The Melveza Server has been started.", "Server Control");
					}
					catch (System.ServiceProcess.TimeoutException)
					{
						MessageBox.Show("The Melveza Server could not be started in a timely manner.", "Server Control");
					}
				}
				else
				{
					MessageBox.Show("The Melveza Server is already started.","Server Control");
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}
		}

		/// <summary>
		/// Mirror of the start handler. It acts only from Running, waits up to 10 seconds for
		/// Stopped, and reports any other state as already stopped.
		/// </summary>
		private void StopTORRELIOServer_Click(object sender, EventArgs e)
		{
			try
			{
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Running)
				{
					//... the stop is not immediate, so wait until the service has fully stopped ...
					ctrl.Stop();
					var timeout = TimeSpan.FromSeconds(10);
					try
					{
						ctrl.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
						MessageBox.Show("The Melveza Server has been stopped.","Server Control");
					}
					catch (System.ServiceProcess.TimeoutException)
					{
						MessageBox.Show("The Melveza Server could not be stopped in a timely manner.", "Error");
					}
				}
				else
				{
					MessageBox.Show("The Melveza Server is already stopped.","Server Control");
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}

		}
    
		/// <summary>
		/// Restarts from any state except Stopped. Stop and Start each get up to 30 seconds. A
		/// timeout throws TimeoutException, which only the general catch handles, so the user sees
		/// the exception text and the service may be left stopped.
		/// </summary>
		private void RestartTORRELIOServer_Click(object sender, EventArgs e)
		{
			try
			{   
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Stopped)
				{
					MessageBox.Show("The Melveza Server is not running, so it can not be restarted.", "Server Control");
					return;
				}
				//... this method allows calling thread to sleep until service
				//reaches the status or until the time-out expires ...
				// A service that cannot reach its database takes about 15 seconds to stop.
				var timeout = TimeSpan.FromSeconds(30);
				// Stop must reach Stopped before Start is called, because starting a service that
				// is not stopped throws.
				ctrl.Stop();
				ctrl.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
				ctrl.Start();
				ctrl.WaitForStatus(ServiceControllerStatus.Running, timeout);

				MessageBox.Show("The Melveza Server has been restarted.","Server Control");
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}
		}

		/// <summary>
		/// Saves the full string with the catalog. WriteConnectionStringToRegistry rethrows
		/// failures and nothing here catches them, so the message below appears only after a
		/// successful write.
		/// </summary>
		private void SaveConnectionStringToReg_Click(object sender, EventArgs e)
		{
			//
			// Generate the connection string
			//
			WriteConnectionStringToRegistry(GenerateConnectionString(false,true));
			MessageBox.Show("The connection string has been saved to the registry.","Action Completed");
		}

		/// <summary>
		/// Reloads the form fields from the registry; the button wired to this handler is hidden.
		/// </summary>
		private void GetConnectionStringFromRegistry(object sender, EventArgs e)
		{
			ParseExistingConnectionString();
		}

		private void FileClose_Click(object sender, EventArgs e)
		{
			//
			// Close the program... the "File \ Close" option
			//
			Close();
		}

		/// <summary>
		/// Menu version of CreateDatabase_Click, with the same checks in the same order.
		/// </summary>
		private void MenuItem53_Click(object sender, EventArgs e)
		{
			//
			// This code shows the "Wait cursor", and allows the cursor in the
			// current textbox to continue to blink during the time occupied
			// by the open database connection.
			//
			Application.DoEvents();

			//
			// Create the database
			//
			// First check the dbms connection
			if (!TryDatabaseConnection())
			{
				MessageBox.Show("A connection could not be made to the database server.  Please check your parameters.", "Error");
				return;
			}

			// Then check if the database exists on the server
			if (!IsdatabasePresent())
			{
				//Right now we only create version 6.0 - other versions are removed because they are too old
				CreateDatabaseV60();
			}
			else
			{
				MessageBox.Show("The database name is already on the server so another database with the same name can not be created.","Error");
			}
		}

		/// <summary>
		/// Menu version of DeleteDatabase_Click. The early return takes the place of the else
		/// branch, but the flow is the same.
		/// </summary>
		private void MenuItemDeleteDatabase_Click(object sender, EventArgs e)
		{
			//
			// First, make sure there is a connection to the database server
			//
			if (!TryDatabaseConnection())
			{
				MessageBox.Show("A connection could not be made to the database server.  Please check your parameters.", "Error");
				return;
			}
			else
			{
				//
				// Second, make sure the database is on the server
				//
				if (!IsdatabasePresent())
				{
					MessageBox.Show("The database is not on the server or is unavailable, so delete action can not occur.", "Error");
					return;
				}
				//
				// Delete the database, only after verifying that the user want's to delete it
				//
				if (Microsoft.VisualBasic.Interaction.MsgBox("Deleting the database is very destructive, and will cause you to loose all of your data.  Make a backup of your database before deleting it.\r\rAre you really sure you want to delete your database?", Microsoft.VisualBasic.MsgBoxStyle.YesNo, "Delete Database Confirmation") == Microsoft.VisualBasic.MsgBoxResult.Yes)
				{
					Application.DoEvents();

					//
					// This code shows the "Wait cursor", and allows the cursor in the
					// current textbox to continue to blink during the time occupied
					// by the open database connection.
					//
					if (DeleteDatabase(DatabaseName.Text.TrimEnd()))
					{
						MessageBox.Show("Database has been deleted.","Action Completed");
					}
				}
			}
		}

		/// <summary>
		/// Opens the connection-string editor modally. This form's fields are not refreshed here
		/// after the editor closes.
		/// </summary>
		private void MenuItemEditConnectionString_Click(object sender, EventArgs e)
		{
			EditConnectionString frm = new EditConnectionString();
			frm.ShowDialog();
		}

		/// <summary>
		/// Same flow as TestConnection_Click, without the DoEvents call.
		/// </summary>
		private void MenuItemTestConnection_Click(object sender, EventArgs e)
		{
			//
			// Test the database connection
			//
			if (TryDatabaseConnection())
			{
				ServerConnection dbServerConn = new ServerConnection();
				dbServerConn.ConnectionString = GenerateConnectionString(false,false);

				dbServerConn.Connect();
				String version = dbServerConn.ServerVersion.ToString();
				dbServerConn.Disconnect();
    
				MessageBox.Show("A successful connection was made to the database." + "\r\r" + "SQL Server Version:" + version, "Database Connection Test");
			}
			else
				MessageBox.Show("A connection could not be made to the database.  Please check your parameters.","Database Connection Test");

		}

		/// <summary>
		/// If reading Status fails, status stays at default(ServiceControllerStatus), numeric 0,
		/// which matches no named state (Stopped is 1). In that case no status message follows the
		/// error box. StopPending, ContinuePending, PausePending and Paused also fall into the
		/// silent default.
		/// </summary>
		private void MenuItemServerStatus_Click(object sender, EventArgs e)
		{
			ServiceControllerStatus status = default(ServiceControllerStatus);
			try
			{
				ServiceController ctrl = new ServiceController("ObdeTro");
   				status = ctrl.Status;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}

			switch (status)
			{
				case ServiceControllerStatus.Running:
					MessageBox.Show("The Melveza Server is running.","Server Status");
					break;
				case ServiceControllerStatus.StartPending:
					MessageBox.Show("The Melveza Server is starting...","Server Status");
					break;
				case ServiceControllerStatus.Stopped:
					MessageBox.Show("The Melveza Server is stopped.","Server Status");
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Menu version of the Start button handler above, with the same 10-second wait and
		/// messages.
		/// </summary>
		private void MenuItemServerStart_Click(object sender, EventArgs e)
		{
			try
			{
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Stopped)
				{
					//... the start is not immediate, so wait until the service has fully started ...
					ctrl.Start();
					var timeout = TimeSpan.FromSeconds(10);
					try
					{
						ctrl.WaitForStatus(ServiceControllerStatus.Running, timeout);
						MessageBox.Show("The Melveza Server has been started.", "Server Control");
					}
					catch (System.ServiceProcess.TimeoutException)
					{
						MessageBox.Show("The Melveza Server could not be started in a timely manner.", "Server Control");
					}
				}
				else
				{
					MessageBox.Show("The Melveza Server is already started.","Server Control");
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}
		}

		/// <summary>
		/// Menu version of the Stop button handler. Here the timeout message carries the Server
		/// Control title instead of Error.
		/// </summary>
		private void MenuItemServerStop_Click(object sender, EventArgs e)
		{
			try
			{
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Running)
				{
					//... the stop is not immediate, so wait until the service has fully stopped ...
					ctrl.Stop();
					var timeout = TimeSpan.FromSeconds(10);
					try
					{
						ctrl.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
						MessageBox.Show("The Melveza Server has been stopped.","Server Control");
					}
					catch (System.ServiceProcess.TimeoutException)
					{
						MessageBox.Show("The Melveza Server could not be stopped in a timely manner.", "Server Control");
					}
				}
				else
				{
					MessageBox.Show("The Melveza Server is already stopped.","Server Control");
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}
		}
    
		/// <summary>
		/// Menu version of the Restart button handler, with the same 30-second waits for each
		/// phase.
		/// </summary>
		private void MenuItemServerRestart_Click(object sender, EventArgs e)
		{
			try
			{   
				ServiceController ctrl = new ServiceController("ObdeTro");
				if (ctrl.Status == ServiceControllerStatus.Stopped)
				{
					MessageBox.Show("The Melveza Server is not running, so it can not be restarted.", "Server Control");
					return;
				}
				//... this method allows calling thread to sleep until service
				//reaches the status or until the time-out expires ...
				// A service that cannot reach its database takes about 15 seconds to stop.
				var timeout = TimeSpan.FromSeconds(30);
				ctrl.Stop();
				ctrl.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
				ctrl.Start();
				ctrl.WaitForStatus(ServiceControllerStatus.Running, timeout);

				MessageBox.Show("The Melveza Server has been restarted.","Server Control");
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.ToString(),"Error");
			}
		}

		/// <summary>
		/// Same write as the button handler but with no confirmation message. The menu item wired
		/// to it is hidden.
		/// </summary>
		private void MenuItemSaveConnStringToReg_Click(object sender, EventArgs e)
		{
			//
			// Generate the connection string
			//
			WriteConnectionStringToRegistry(GenerateConnectionString(false,true));
		}

		/// <summary>
		/// Deletes every Cardholders row whose AdminLogin is admin, then inserts a fresh default
		/// admin with the default password hash. The two statements run on separate connections
		/// with no transaction, so if the insert fails the deleted rows stay deleted. Exceptions
		/// from either statement are not caught here.
		/// </summary>
		private void MenuItemAddAdminToDatabase_Click_1(object sender, EventArgs e)
		{
			// First check if the database exists on the server
			if (!IsdatabasePresent())
			{
				MessageBox.Show("The database is not on the server or is unavailable, so adding a Admin record is not possible.", "Error");
			}
			else
			{
				Cryptography crypto = new Cryptography();
				byte[] AdminPass = crypto.CreateDBPassword("password");
				
				// AdminLogin is CHAR(20). SQL Server ignores trailing spaces when comparing
				// strings, so this equality matches the padded stored value.
				var Statement1 = "DELETE FROM dbo.Cardholders WHERE AdminLogin = 'admin'";
						
				using (SqlConnection Conn1 = new SqlConnection(GenerateConnectionString(false,true)))
				using (SqlCommand Command = new SqlCommand(Statement1, Conn1))
				{
					Conn1.Open();
					Command.ExecuteNonQuery();
					Conn1.Close();
				}

					//Insert the admin login that goes with the default password
				Statement1 = "INSERT INTO dbo.Cardholders(Firstname,Lastname,AdminBoolean,AdminLogin,AdminPassword) VALUES('Default','Admin',1,'admin',@Content)";
						
				using (SqlConnection Conn2 = new SqlConnection(GenerateConnectionString(false,true)))
				using (SqlCommand Command = new SqlCommand(Statement1, Conn2))
				{
					Command.Parameters.Add("@Content", SqlDbType.VarBinary).Value = AdminPass;
					Conn2.Open();
					Command.ExecuteNonQuery();
					Conn2.Close();
				}

				MessageBox.Show("Default Admin record added to database.", "Action Complete");
			}
		}

		private void MenuItemShowAbout_Click(object sender, EventArgs e)
		{
			About frm = new About();
			frm.ShowDialog();
		}

		/// <summary>
		/// All six field handlers regenerate the masked preview with the catalog included, so the
		/// box tracks each edit.
		/// </summary>
		private void Login_TextChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}

		private void Password_TextChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}

		private void WindowsAuthentication_CheckedChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}

		private void SQLServerAuthentication_CheckedChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}

		private void ServerName_TextChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}

		private void DatabaseName_TextChanged(object sender, EventArgs e)
		{
			this.GeneratedConnectionString.Text = GenerateConnectionString(true,true);
		}
		
		/// <summary>
		/// Splits the saved string on ';' and each part on '=', then copies recognised keys,
		/// compared in upper case, into the controls. Example: Server=.\x;User Id=sa sets
		/// ServerName and Login. Only the text between the first and second '=' is kept, so a value
		/// containing '=' is cut there. An empty part matches no key. An exception stops parsing
		/// silently and keeps the fields already set.
		/// </summary>
		private void ParseExistingConnectionString()
		{
			try 
			{  
				//Get the info from the registry 
				string[] strArray;
				string[] str = ReadConnectionStringFromRegistry().Split(';');
   
				//
				// This splits the connection string apart into the individual values
				//
				foreach (string s in str)
				{
					strArray = s.Split('=');
    
					//
					// Change the radio button state if needed
					//
					if (strArray[0].ToUpper() == "INTEGRATED SECURITY")
					{
						// Any value other than FALSE, such as True or SSPI, selects Windows
						// authentication. Checking one radio button clears the other because both
						// sit in GroupBox1.
						if (strArray[1].ToUpper() == "FALSE")
							SQLServerAuthentication.Checked = true;
						else
							WindowsAuthentication.Checked = true;
					}
    
					// Both key spellings are accepted, matching what GenerateConnectionString
					// writes for each authentication mode.
					if (strArray[0].ToUpper() == "SERVER" || strArray[0].ToUpper() == "DATA SOURCE")
						ServerName.Text = strArray[1].Trim();
					if (strArray[0].ToUpper() == "INITIAL CATALOG")
						DatabaseName.Text = strArray[1].Trim();
					if (strArray[0].ToUpper() == "PASSWORD")
						Password.Text = strArray[1].Trim();
					if (strArray[0].ToUpper() == "USER ID")
						Login.Text = strArray[1].Trim();
				}
			}
			catch (Exception) 
			{
			}

		}

		/// <summary>
		/// Reads the AdminPassword of the first row for the given login and checks the supplied
		/// password against it. If no row matches, the empty array makes ComparePasswords throw
		/// internally and return false. A NULL column makes the byte[] cast throw, and connection
		/// errors also leave this method.
		/// </summary>
		public bool LookupEncryptedLogin(string AdminName, string Password)
		{
			byte[] AdminPassword = new byte[0];
			
			using (SqlConnection Conn = new SqlConnection(GenerateConnectionString(false,true)))
			{
				Conn.Open();

				var cmd = new SqlCommand("SELECT AdminPassword FROM dbo.Cardholders WHERE AdminLogin = @AdminName", Conn);
				// A null login is searched as the empty string.
				cmd.Parameters.AddWithValue("@AdminName", AdminName ?? string.Empty);
				var rdr = cmd.ExecuteReader();

				if (rdr.Read())
				{
					AdminPassword = (byte[]) rdr[0];
				}
			}
			return ComparePasswords(AdminPassword, Password);
		}


		/// <summary>
		/// Compares against the layout CreateSaltedPassword produces: SHA1(SHA1(password) followed
		/// by the salt), then the 4-byte salt, 24 bytes in all. The salt is taken from the last
		/// four stored bytes, the supplied password is rebuilt with it, and the two arrays must
		/// match byte for byte. A null value or one shorter than four bytes throws into the catch
		/// and yields false.
		/// </summary>
		public bool ComparePasswords(byte[] storedPassword, string suppliedPassword)
		{
			bool result;

			try
			{
				//
				// Create a temp array to hold the Salt value
				//
				byte[] saltValue = new byte[4];
			
				//
				// Copy the Salt value arrat from the storedPassword variable
				//
				int SaltStart = storedPassword.Length - 4;
				// Example: a 24-byte stored value gives SaltStart 20, so bytes 20 to 23 are
				// copied.
				for (int i = 0; i <= 3; i++)
				{
					saltValue[i] = storedPassword[SaltStart+i];
				}
			
				//
				// Hash the suppliedPassword
				//
				byte[] hashValue = CreatePasswordHash(suppliedPassword);
			
				//
				// Join the hashValue and saltValue into a single array
				// to match the arrayg from the storedPassword variable
				//
				byte[] saltedSuppliedPassword = CreateSaltedPassword(saltValue, hashValue);

				//
				// Now compare the two arrays of bytes to see if they match
				//
				result = CompareByteArray(storedPassword, saltedSuppliedPassword);
			}
			catch (Exception)
			{
				result = false;
			}

			return result;
		}

		/// <summary>
		/// Encodes the password as UTF-8 and hashes it with SHA-1, giving 20 bytes. A null password
		/// throws inside and returns the empty array instead.
		/// </summary>
		public byte[] CreatePasswordHash(string password)
		{
			byte[] Result = new byte[0];

			try
			{
				var hashSHA1 = new System.Security.Cryptography.SHA1Managed();
				Result = hashSHA1.ComputeHash(Encoding.UTF8.GetBytes(password));
			}
			catch (Exception)
			{
			}

			return Result;
		}

		/// <summary>
		/// Appends the salt to the unsalted hash, hashes the result with SHA-1, then appends the
		/// salt again so it can be recovered later. With a 20-byte hash and a 4-byte salt, 24 bytes
		/// are hashed to 20, plus the salt gives 24. Null input returns the empty array, which
		/// matches no stored value of nonzero length.
		/// </summary>
		public byte[] CreateSaltedPassword(byte[] saltValue, byte[] unsaltedPassword)
		{
			byte[] Results = new byte[0];
			try
			{
				byte[] SaltedAndHashedValue = new byte[unsaltedPassword.Length + saltValue.Length];

				unsaltedPassword.CopyTo(SaltedAndHashedValue, 0);
				saltValue.CopyTo(SaltedAndHashedValue, unsaltedPassword.Length);

				var algorithm = new System.Security.Cryptography.SHA1Managed();
				byte[] saltedpassword = algorithm.ComputeHash(SaltedAndHashedValue);

				byte[] destinationArray = new byte[saltedpassword.Length + saltValue.Length];
				saltedpassword.CopyTo(destinationArray, 0);
				saltValue.CopyTo(destinationArray, saltedpassword.Length);

				Results = destinationArray;
			}
			catch (Exception)
			{
			}

			return Results;
		}

		/// <summary>
		/// Different lengths give false at once, and the loop stops at the first mismatching byte.
		/// A null array throws into the catch and leaves false.
		/// </summary>
		private bool CompareByteArray(byte[] arrayA, byte[] arrayB)
		{
			bool Result = false;
			try 
			{
				if (arrayA.Length != arrayB.Length)
				{
					return false;
				}

				for (int i = 0, loopTo = arrayA.Length - 1; i <= loopTo; i++)
				{
					if (!arrayA[i].Equals(arrayB[i]))
					{
						return false;
					}
				}

				Result = true;
			}
			catch (Exception)
			{
			}
			
			return Result;
		}

		private void ConvertPasswordColumnsCheck()
		{
			//
			// See if we need to do the conversion.  If not, just exit the function.
			//
			String CurrentVersion = DatabaseVersion();
			int i = CurrentVersion.LastIndexOf(".");
			if (i>0) CurrentVersion = CurrentVersion.Substring(0, i);
			if (Double.Parse(CurrentVersion, System.Globalization.CultureInfo.InvariantCulture) < 6)
			{
				// The steps run in a fixed order, each on its own connection with the catalog: add
				// the new column, copy the data, drop the procedure that names the old column,
				// drop the old column, rename the new one, recreate the procedure, stamp the
				// version. Failures are ignored in every step except the copy, so a rerun after a
				// partial upgrade carries on past steps already done.
				try
				{
					//
					// Add the AdminPasswordNew column
					//
					String table = "ALTER TABLE Cardholders ADD AdminPasswordNew BINARY(24) NULL";
					using (SqlConnection Conn = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command = new SqlCommand(table, Conn))
					{
						Conn.Open();
						Command.ExecuteNonQuery();
						Conn.Close();
					}
				}
				catch
				{
				}

				try
				{
					//
					// Move the password data from the old column to the new column
					//
					String table2 = "UPDATE Cardholders SET AdminPasswordNew = CONVERT(BINARY(24),AdminPassword)";
					// CONVERT to BINARY(24) keeps the first 24 bytes of each old value and pads
					// shorter values with zero bytes.
					using (SqlConnection Conn2 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command2 = new SqlCommand(table2, Conn2))
					{
						Conn2.Open();
						Command2.ExecuteNonQuery();
						Conn2.Close();
					}
				}
				catch
				{
					// Without the copy the old column still holds the only passwords, so it is not dropped.
					return;
				}

				// The procedure refers to AdminPassword, so it is dropped before that column goes
				// and recreated after the rename.
				try
				{
					//
					// Remove the AddCardholder Procedure before deleting the AdminPassword column
					//
					String proc = "DROP PROCEDURE AddCardholder";
					using (SqlConnection Conn3 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command3 = new SqlCommand(proc, Conn3))
					{
						Conn3.Open();
						Command3.ExecuteNonQuery();
						Conn3.Close();
					}
				}
				catch
				{
				}

				try
				{
					//
					// Remove the old AminPassword column
					//
					String procs = "ALTER TABLE Cardholders DROP COLUMN AdminPassword";
					using (SqlConnection Conn4 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command4 = new SqlCommand(procs, Conn4))
					{
						Conn4.Open();
						Command4.ExecuteNonQuery();
						Conn4.Close();
					}
				}
				catch
				{
				}

				// sp_rename takes the column as table.column plus the new bare name; 'COLUMN'
				// tells it what kind of object to rename.
				try
				{
					//
					// Change the name of the new column to match the old column name
					//
					String tables = "EXEC sp_rename 'Cardholders.AdminPasswordNew', 'AdminPassword', 'COLUMN';";
					using (SqlConnection Conn5 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command5 = new SqlCommand(tables, Conn5))
					{
						Conn5.Open();
						Command5.ExecuteNonQuery();
						Conn5.Close();
					}
				}
				catch
				{
				}

				// Same definition as in CreateDatabaseV60, except that @AdminPassword is
				// BINARY(24) to match the converted column.
				try
				{
					//
					// Recreate the AddCardholder procedure after recreating the AdminPassword column
					//
					String procedures = "CREATE PROCEDURE AddCardholder (@FirstName char(50),@Lastname char(50),@Initial char(2),@Address1 char(40),@Address2 char(40),@City char(30),@State char(30),@Country char(50),@Zip char(20),@Phone1 Char(20),@Phone2 Char(20),@PhoneCell Char(20),@Company char(60),@Position char(40),@Department char(40),@Fax char(20),@Email char(40),@Web char(40),@Data1 char(40),@Data2 char(40),@Data3 char(40),@Data4 char(40),@Data5 char(40),@Data6 char(40),@Data7 char(40),@Data8 char(40),@Data9 char(40),@Data10 char(40),@Data11 char(40),@Data12 char(40),@Data13 char(40),@Data14 char(40),@Notes char(6000),@AdminLogin char(20),@AdminPassword BINARY(24),@AdminBoolean bit,@PhotoBoolean bit,@ID bigint OUTPUT) AS INSERT INTO Cardholders(FirstName,Lastname,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web,Data1,Data2,Data3,Data4,Data5,Data6,Data7,Data8,Data9,Data10,Data11,Data12,Data13,Data14,Notes,AdminLogin,AdminPassword,AdminBoolean,PhotoBoolean) VALUES(@FirstName,@Lastname,@Initial,@Address1,@Address2,@City,@State,@Country,@Zip,@Phone1,@Phone2,@PhoneCell,@Company,@Position,@Department,@Fax,@Email,@Web,@Data1,@Data2,@Data3,@Data4,@Data5,@Data6,@Data7,@Data8,@Data9,@Data10,@Data11,@Data12,@Data13,@Data14,@Notes,@AdminLogin,@AdminPassword,@AdminBoolean,@PhotoBoolean) SELECT @ID = @@Identity RETURN;";
					using (SqlConnection Conn6 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command6 = new SqlCommand(procedures, Conn6))
					{
						Conn6.Open();
						Command6.ExecuteNonQuery();
						Conn6.Close();
					}
				}
				catch
				{
				}

				// Writes 6.0, which parses to 6 and is not below 6, so the next check skips the
				// conversion.
				try
				{
					//
					// Label the database with the correct version number
					//
					String tables2 = "UPDATE dbo.DatabaseParameters SET Value = '6.0' WHERE Parameter = 'Version'";
					using (SqlConnection Conn7 = new SqlConnection(GenerateConnectionString(false,true)))
					using (SqlCommand Command7 = new SqlCommand(tables2, Conn7))
					{
						Conn7.Open();
						Command7.ExecuteNonQuery();
						Conn7.Close();
					}
				}
				catch
				{
				}
			}
		}

		/// <summary>
		/// Returns the Value of the single Version row, or 0.0.0 when there are no rows, several
		/// rows, or any failure. A NULL Value comes back as an empty string.
		/// </summary>
		public string DatabaseVersion()
		{
			string Result = "0.0.0";
			try
			{
				DataSet ds = GetDataset("SELECT * FROM DatabaseParameters WHERE Parameter = 'Version';", "DatabaseParameters");
				if (ds.Tables["DatabaseParameters"].Rows.Count == 0 | ds.Tables["DatabaseParameters"].Rows.Count > 1)
				{
					Result = "0.0.0";
				}
				else
				{
					Result = Convert.ToString(ds.Tables["DatabaseParameters"].Rows[0]["Value"]);
				}
			}
			catch (Exception)
			{
			}

			return Result;
		}

		/// <summary>
		/// Fills a table named Table in a new DataSet from one query, over a connection with the
		/// catalog. Errors are not caught here; DatabaseVersion's catch handles them on its path.
		/// </summary>
		private DataSet GetDataset(string SQL, string Table)
		{
			DataSet ds = new DataSet();
			using (SqlConnection Conn = new SqlConnection(this.GenerateConnectionString(false,true)))
			using (var adapter = new SqlDataAdapter(SQL, Conn))
			{
				Conn.Open();
				adapter.Fill(ds, Table);
				Conn.Close();
			}
			return ds;
		}

		/// <summary>
		/// Runs the password column upgrade from the hidden Test button. A FormatException from
		/// version parsing is not caught on this path.
		/// </summary>
		private void Button9_Click(object sender, EventArgs e)
		{
			this.ConvertPasswordColumnsCheck();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only explicit disposal releases the designer's component container, which owns
			// MainMenu1; finalization skips it.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Main));
			Button7 = new Button();
			MenuItem33 = new MenuItem();
			MenuItem38 = new MenuItem();
			MenuItem40 = new MenuItem();
			MenuItem41 = new MenuItem();
			MenuItem42 = new MenuItem();
			MenuItem43 = new MenuItem();
			MenuItem44 = new MenuItem();
			MenuItem26 = new MenuItem();
			MenuItem45 = new MenuItem();
			MenuItem6 = new MenuItem();
			MenuItem24 = new MenuItem();
			MenuItem25 = new MenuItem();
			MenuItem7 = new MenuItem();
			Button8 = new Button();
			MenuItem9 = new MenuItem();
			GeneratedConnectionString = new TextBox();
			GroupBox1 = new GroupBox();
			button9 = new Button();
			Password = new TextBox();
			PasswordLabel = new Label();
			Login = new TextBox();
			LoginLabel = new Label();
			SQLServerAuthentication = new RadioButton();
			WindowsAuthentication = new RadioButton();
			Button5 = new Button();
			ServerName = new TextBox();
			Label1 = new Label();
			DatabaseName = new TextBox();
			Label2 = new Label();
			Button6 = new Button();
			Button4 = new Button();
			Button3 = new Button();
			Button2 = new Button();
			Button1 = new Button();
			CreatDatabase = new Button();
			MenuItem8 = new MenuItem();
			MenuItem29 = new MenuItem();
			MenuItem48 = new MenuItem();
			MenuItem46 = new MenuItem();
			MenuItem27 = new MenuItem();
			MenuItem30 = new MenuItem();
			MenuItem51 = new MenuItem();
			MenuItem28 = new MenuItem();
			MenuItem14 = new MenuItem();
			MenuItem15 = new MenuItem();
			MenuItem4 = new MenuItem();
			MenuItem20 = new MenuItem();
			MenuItem3 = new MenuItem();
			MenuItem53 = new MenuItem();
			MenuItem1 = new MenuItem();
			MenuItem10 = new MenuItem();
			MenuItem5 = new MenuItem();
			MenuItem55 = new MenuItem();
			MainMenu1 = new MainMenu(components);
			MenuItem16 = new MenuItem();
			MenuItem17 = new MenuItem();
			MenuItem54 = new MenuItem();
			MenuItem22 = new MenuItem();
			MenuItem11 = new MenuItem();
			MenuItem2 = new MenuItem();
			MenuItem56 = new MenuItem();
			MenuItem57 = new MenuItem();
			MenuItem52 = new MenuItem();
			MenuItem21 = new MenuItem();
			MenuItem50 = new MenuItem();
			MenuItem18 = new MenuItem();
			ActivationMenuItem = new MenuItem();
			MenuItem32 = new MenuItem();
			MenuItem31 = new MenuItem();
			GroupBox1.SuspendLayout();
			SuspendLayout();
			// 
			// Button7
			// 
			Button7.Location = new Point(368, 338);
			Button7.Name = "Button7";
			Button7.Size = new Size(106, 76);
			Button7.TabIndex = 46;
			Button7.Text = "Save Connection String to Registry";
			Button7.UseVisualStyleBackColor = true;
			Button7.Click += SaveConnectionStringToReg_Click;
			// 
			// MenuItem33
			// 
			MenuItem33.Index = 4;
			MenuItem33.Text = "Activate License";
			// 
			// MenuItem38
			// 
			MenuItem38.Index = 5;
			MenuItem38.MenuItems.AddRange(new MenuItem[] { MenuItem40, MenuItem41, MenuItem42, MenuItem43, MenuItem44, MenuItem26, MenuItem45 });
			MenuItem38.Text = "Activate Extended License";
			// 
			// MenuItem40
			// 
			MenuItem40.Index = 0;
			MenuItem40.Text = "8 Door";
			// 
			// MenuItem41
			// 
			MenuItem41.Index = 1;
			MenuItem41.Text = "16 Door";
			// 
			// MenuItem42
			// 
			MenuItem42.Index = 2;
			MenuItem42.Text = "32 Door";
			// 
			// MenuItem43
			// 
			MenuItem43.Index = 3;
			MenuItem43.Text = "64 Door";
			// 
			// MenuItem44
			// 
			MenuItem44.Index = 4;
			MenuItem44.Text = "128 Door";
			// 
			// MenuItem26
			// 
			MenuItem26.Index = 5;
			MenuItem26.Text = "256 Door";
			// 
			// MenuItem45
			// 
			MenuItem45.Index = 6;
			MenuItem45.Text = "Unlimited";
			// 
			// MenuItem6
			// 
			MenuItem6.Index = 5;
			MenuItem6.MenuItems.AddRange(new MenuItem[] { MenuItem24, MenuItem25, MenuItem7 });
			MenuItem6.Text = "Help";
			// 
			// MenuItem24
			// 
			MenuItem24.Index = 0;
			MenuItem24.Text = "What is a database version?";
			MenuItem24.Visible = false;
			// 
			// MenuItem25
			// 
			MenuItem25.Index = 1;
			MenuItem25.Text = "-";
			MenuItem25.Visible = false;
			// 
			// MenuItem7
			// 
			MenuItem7.Index = 2;
			MenuItem7.Text = "About";
			MenuItem7.Click += MenuItemShowAbout_Click;
			// 
			// Button8
			// 
			Button8.Location = new Point(368, 379);
			Button8.Name = "Button8";
			Button8.Size = new Size(106, 35);
			Button8.TabIndex = 36;
			Button8.Text = "Get Connection String from Registry";
			Button8.UseVisualStyleBackColor = true;
			Button8.Visible = false;
			Button8.Click += GetConnectionStringFromRegistry;
			// 
			// MenuItem9
			// 
			MenuItem9.Index = 3;
			MenuItem9.Text = "-";
			// 
			// GeneratedConnectionString
			// 
			GeneratedConnectionString.Location = new Point(16, 338);
			GeneratedConnectionString.Multiline = true;
			GeneratedConnectionString.Name = "GeneratedConnectionString";
			GeneratedConnectionString.ReadOnly = true;
			GeneratedConnectionString.Size = new Size(341, 76);
			GeneratedConnectionString.TabIndex = 45;
			GeneratedConnectionString.Text = "Melveza";
			// 
			// GroupBox1
			// 
			GroupBox1.Controls.Add(button9);
			GroupBox1.Controls.Add(Password);
			GroupBox1.Controls.Add(PasswordLabel);
			GroupBox1.Controls.Add(Login);
			GroupBox1.Controls.Add(LoginLabel);
			GroupBox1.Controls.Add(SQLServerAuthentication);
			GroupBox1.Controls.Add(WindowsAuthentication);
			GroupBox1.Location = new Point(17, 130);
			GroupBox1.Name = "GroupBox1";
			GroupBox1.Size = new Size(457, 189);
			GroupBox1.TabIndex = 40;
			GroupBox1.TabStop = false;
			GroupBox1.Text = "SQL Server Authentication";
			// 
			// button9
			// 
			button9.Location = new Point(361, 19);
			button9.Name = "button9";
			button9.Size = new Size(75, 23);
			button9.TabIndex = 10;
			button9.Text = "Test";
			button9.UseVisualStyleBackColor = true;
			button9.Visible = false;
			button9.Click += Button9_Click;
			// 
			// Password
			// 
			Password.Location = new Point(22, 153);
			Password.Name = "Password";
			Password.PasswordChar = '*';
			Password.Size = new Size(414, 20);
			Password.TabIndex = 8;
			Password.TextChanged += Password_TextChanged;
			// 
			// PasswordLabel
			// 
			PasswordLabel.Location = new Point(19, 134);
			PasswordLabel.Name = "PasswordLabel";
			PasswordLabel.Size = new Size(176, 16);
			PasswordLabel.TabIndex = 9;
			PasswordLabel.Text = "Password";
			// 
			// Login
			// 
			Login.Location = new Point(22, 102);
			Login.Name = "Login";
			Login.Size = new Size(414, 20);
			Login.TabIndex = 6;
			Login.TextChanged += Login_TextChanged;
			// 
			// LoginLabel
			// 
			LoginLabel.Location = new Point(19, 83);
			LoginLabel.Name = "LoginLabel";
			LoginLabel.Size = new Size(176, 16);
			LoginLabel.TabIndex = 7;
			LoginLabel.Text = "Login";
			// 
			// SQLServerAuthentication
			// 
			SQLServerAuthentication.AutoSize = true;
			SQLServerAuthentication.Checked = true;
			SQLServerAuthentication.Location = new Point(22, 29);
			SQLServerAuthentication.Name = "SQLServerAuthentication";
			SQLServerAuthentication.Size = new Size(151, 17);
			SQLServerAuthentication.TabIndex = 5;
			SQLServerAuthentication.TabStop = true;
			SQLServerAuthentication.Text = "SQL Server Authentication";
			SQLServerAuthentication.UseVisualStyleBackColor = true;
			SQLServerAuthentication.CheckedChanged += SQLServerAuthentication_CheckedChanged;
			// 
			// WindowsAuthentication
			// 
			WindowsAuthentication.AutoSize = true;
			WindowsAuthentication.Location = new Point(22, 52);
			WindowsAuthentication.Name = "WindowsAuthentication";
			WindowsAuthentication.Size = new Size(140, 17);
			WindowsAuthentication.TabIndex = 4;
			WindowsAuthentication.Text = "Windows Authentication";
			WindowsAuthentication.UseVisualStyleBackColor = true;
			WindowsAuthentication.CheckedChanged += WindowsAuthentication_CheckedChanged;
			// 
			// Button5
			// 
			Button5.Location = new Point(142, 468);
			Button5.Name = "Button5";
			Button5.Size = new Size(100, 23);
			Button5.TabIndex = 38;
			Button5.Text = "Delete Database";
			Button5.UseVisualStyleBackColor = true;
			Button5.Click += DeleteDatabase_Click;
			// 
			// ServerName
			// 
			ServerName.Location = new Point(39, 94);
			ServerName.Name = "ServerName";
			ServerName.Size = new Size(414, 20);
			ServerName.TabIndex = 43;
			ServerName.Text = ".\\torrelio";
			ServerName.TextChanged += ServerName_TextChanged;
			// 
			// Label1
			// 
			Label1.Location = new Point(24, 76);
			Label1.Name = "Label1";
			Label1.Size = new Size(339, 15);
			Label1.TabIndex = 44;
			Label1.Text = "SQL Server Name (SERVERNAME\\INSTANCE)";
			// 
			// DatabaseName
			// 
			DatabaseName.Location = new Point(39, 43);
			DatabaseName.Name = "DatabaseName";
			DatabaseName.Size = new Size(414, 20);
			DatabaseName.TabIndex = 41;
			DatabaseName.Text = "Melveza";
			DatabaseName.TextChanged += DatabaseName_TextChanged;
			// 
			// Label2
			// 
			Label2.Location = new Point(24, 24);
			Label2.Name = "Label2";
			Label2.Size = new Size(208, 16);
			Label2.TabIndex = 42;
			Label2.Text = "Database Name";
			// 
			// Button6
			// 
			Button6.Location = new Point(354, 435);
			Button6.Name = "Button6";
			Button6.Size = new Size(120, 23);
			Button6.TabIndex = 39;
			Button6.Text = "Restart TORRELIO Server";
			Button6.UseVisualStyleBackColor = true;
			Button6.Click += RestartTORRELIOServer_Click;
			// 
			// Button4
			// 
			Button4.Location = new Point(248, 468);
			Button4.Name = "Button4";
			Button4.Size = new Size(100, 23);
			Button4.TabIndex = 37;
			Button4.Text = "Stop TORRELIO Server";
			Button4.UseVisualStyleBackColor = true;
			Button4.Click += StopTORRELIOServer_Click;
			// 
			// Button3
			// 
			Button3.Location = new Point(248, 435);
			Button3.Name = "Button3";
			Button3.Size = new Size(100, 23);
			Button3.TabIndex = 35;
			Button3.Text = "Start TORRELIO Server";
			Button3.UseVisualStyleBackColor = true;
			Button3.Click += StartTORRELIOServer_Click;
			// 
			// Button2
			// 
			Button2.Location = new Point(420, 468);
			Button2.Name = "Button2";
			Button2.Size = new Size(53, 23);
			Button2.TabIndex = 33;
			Button2.Text = "Exit";
			Button2.UseVisualStyleBackColor = true;
			Button2.Click += CloseButton_Click;
			// 
			// Button1
			// 
			Button1.Location = new Point(16, 435);
			Button1.Name = "Button1";
			Button1.Size = new Size(120, 56);
			Button1.TabIndex = 32;
			Button1.Text = "Test Connection";
			Button1.UseVisualStyleBackColor = true;
			Button1.Click += TestConnection_Click;
			// 
			// CreatDatabase
			// 
			CreatDatabase.Location = new Point(142, 435);
			CreatDatabase.Name = "CreatDatabase";
			CreatDatabase.Size = new Size(100, 23);
			CreatDatabase.TabIndex = 34;
			CreatDatabase.Text = "Create Database";
			CreatDatabase.UseVisualStyleBackColor = true;
			CreatDatabase.Click += CreateDatabase_Click;
			// 
			// MenuItem8
			// 
			MenuItem8.Index = 2;
			MenuItem8.Text = "Delete License";
			// 
			// MenuItem29
			// 
			MenuItem29.Index = 3;
			MenuItem29.Text = "Stop Melveza Server";
			MenuItem29.Click += MenuItemServerStop_Click;
			// 
			// MenuItem48
			// 
			MenuItem48.Index = 1;
			MenuItem48.Text = "-";
			// 
			// MenuItem46
			// 
			MenuItem46.Index = 0;
			MenuItem46.Text = "Melveza Server Status";
			MenuItem46.Click += MenuItemServerStatus_Click;
			// 
			// MenuItem27
			// 
			MenuItem27.Index = 2;
			MenuItem27.MenuItems.AddRange(new MenuItem[] { MenuItem46, MenuItem48, MenuItem30, MenuItem29, MenuItem51, MenuItem28, MenuItem14 });
			MenuItem27.Text = "TORRELIO Server";
			// 
			// MenuItem30
			// 
			MenuItem30.Index = 2;
			MenuItem30.Text = "Start Melveza Server";
			MenuItem30.Click += MenuItemServerStart_Click;
			// 
			// MenuItem51
			// 
			MenuItem51.Index = 4;
			MenuItem51.Text = "-";
			// 
			// MenuItem28
			// 
			MenuItem28.Index = 5;
			MenuItem28.Text = "Restart Melveza Server";
			MenuItem28.Click += MenuItemServerRestart_Click;
			// 
			// MenuItem14
			// 
			MenuItem14.Index = 6;
			MenuItem14.Text = "Save Current Connection String in Registry";
			MenuItem14.Visible = false;
			MenuItem14.Click += MenuItemSaveConnStringToReg_Click;
			// 
			// MenuItem15
			// 
			MenuItem15.Index = 5;
			MenuItem15.Text = "Test Connection to SQL Server";
			MenuItem15.Click += MenuItemTestConnection_Click;
			// 
			// MenuItem4
			// 
			MenuItem4.Index = 4;
			MenuItem4.Text = "-";
			// 
			// MenuItem20
			// 
			MenuItem20.Index = 2;
			MenuItem20.Text = "-";
			// 
			// MenuItem3
			// 
			MenuItem3.Index = 1;
			MenuItem3.Text = "Delete Database";
			MenuItem3.Click += MenuItemDeleteDatabase_Click;
			// 
			// MenuItem53
			// 
			MenuItem53.Index = 0;
			MenuItem53.Text = "Create Database";
			MenuItem53.Click += MenuItem53_Click;
			// 
			// MenuItem1
			// 
			MenuItem1.Index = 1;
			MenuItem1.MenuItems.AddRange(new MenuItem[] { MenuItem53, MenuItem3, MenuItem20, MenuItem10, MenuItem4, MenuItem15 });
			MenuItem1.Text = "SQL Server";
			// 
			// MenuItem10
			// 
			MenuItem10.Index = 3;
			MenuItem10.Text = "Edit Connection String";
			MenuItem10.Click += MenuItemEditConnectionString_Click;
			// 
			// MenuItem5
			// 
			MenuItem5.Index = 0;
			MenuItem5.Text = "Exit";
			MenuItem5.Click += FileClose_Click;
			// 
			// MenuItem55
			// 
			MenuItem55.Index = 0;
			MenuItem55.MenuItems.AddRange(new MenuItem[] { MenuItem5 });
			MenuItem55.Text = "File";
			// 
			// MainMenu1
			// 
			MainMenu1.MenuItems.AddRange(new MenuItem[] { MenuItem55, MenuItem1, MenuItem27, MenuItem16, ActivationMenuItem, MenuItem6 });
			// 
			// MenuItem16
			// 
			MenuItem16.Index = 3;
			MenuItem16.MenuItems.AddRange(new MenuItem[] { MenuItem17, MenuItem54, MenuItem22, MenuItem11, MenuItem2, MenuItem56, MenuItem57, MenuItem52, MenuItem21, MenuItem50, MenuItem18 });
			MenuItem16.Text = "Tools";
			// 
			// MenuItem17
			// 
			MenuItem17.Index = 0;
			MenuItem17.Text = "Add Default Admin to Database";
			MenuItem17.Click += MenuItemAddAdminToDatabase_Click_1;
			// 
			// MenuItem54
			// 
			MenuItem54.Index = 1;
			MenuItem54.Text = "-";
			MenuItem54.Visible = false;
			// 
			// MenuItem22
			// 
			MenuItem22.Index = 2;
			MenuItem22.Text = "Create Database Version 2.5";
			MenuItem22.Visible = false;
			// 
			// MenuItem11
			// 
			MenuItem11.Index = 3;
			MenuItem11.Text = "Create Database Version 2.0";
			MenuItem11.Visible = false;
			// 
			// MenuItem2
			// 
			MenuItem2.Index = 4;
			MenuItem2.Text = "Create Database Version 1.0";
			MenuItem2.Visible = false;
			// 
			// MenuItem56
			// 
			MenuItem56.Index = 5;
			MenuItem56.Text = "-";
			MenuItem56.Visible = false;
			// 
			// MenuItem57
			// 
			MenuItem57.Index = 6;
			MenuItem57.Text = "Update Version 2.5 Database to Version 3.0";
			MenuItem57.Visible = false;
			// 
			// MenuItem52
			// 
			MenuItem52.Index = 7;
			MenuItem52.Text = "Update Version 2.0 Database to Version 2.5";
			MenuItem52.Visible = false;
			// 
			// MenuItem21
			// 
			MenuItem21.Index = 8;
			MenuItem21.Text = "Update Version 1.0 Database to Version 2.0";
			MenuItem21.Visible = false;
			// 
			// MenuItem50
			// 
			MenuItem50.Index = 9;
			MenuItem50.Text = "-";
			MenuItem50.Visible = false;
			// 
			// MenuItem18
			// 
			MenuItem18.Index = 10;
			MenuItem18.Text = "Set Database Connection String in V1.0 TORRELIO.CFG file";
			MenuItem18.Visible = false;
			// 
			// ActivationMenuItem
			// 
			ActivationMenuItem.Index = 4;
			ActivationMenuItem.MenuItems.AddRange(new MenuItem[] { MenuItem32, MenuItem31, MenuItem8, MenuItem9, MenuItem33, MenuItem38 });
			ActivationMenuItem.Text = "Activation";
			ActivationMenuItem.Visible = false;
			// 
			// MenuItem32
			// 
			MenuItem32.Index = 0;
			MenuItem32.Text = "";
			// 
			// MenuItem31
			// 
			MenuItem31.Index = 1;
			MenuItem31.Text = "-";
			// 
			// Main
			// 
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(490, 515);
			Controls.Add(Button7);
			Controls.Add(Button8);
			Controls.Add(GeneratedConnectionString);
			Controls.Add(GroupBox1);
			Controls.Add(Button5);
			Controls.Add(ServerName);
			Controls.Add(Label1);
			Controls.Add(DatabaseName);
			Controls.Add(Label2);
			Controls.Add(Button6);
			Controls.Add(Button4);
			Controls.Add(Button3);
			Controls.Add(Button2);
			Controls.Add(Button1);
			Controls.Add(CreatDatabase);
			FormBorderStyle = FormBorderStyle.FixedSingle;
			Icon = ((Icon)(resources.GetObject("$this.Icon")));
			Menu = MainMenu1;
			Name = "Main";
			StartPosition = FormStartPosition.CenterScreen;
			Text = "TORRELIO Server Manager";
			GroupBox1.ResumeLayout(false);
			GroupBox1.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
		#endregion
    }
}
