/*
 * Turns each data operation of the client into a numbered text command for a server, and the
 * server's text reply back into .NET values. Every public method joins its arguments into one
 * '|'-separated string and hands it, with a three-digit code, to SendCommandToServer on the single
 * ServerCommunications instance. It then ignores the reply, returns it as text, or parses it with
 * Int32.Parse, Int64 conversion, Boolean.Parse, Base64 or a fixed date format. Tables travel in
 * both directions as a DataSet's XML schema and XML data joined by '|'. The methods need no
 * particular call order among themselves.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Windows.Forms;
using System.Net.Mail;
using System.Globalization;

namespace DalvaNix
{
    /// <summary>
    /// Holds no data beyond the outgoing argument string. Each call is one round trip through
    /// ServerComms, and a reply that cannot be parsed surfaces as the parse method's exception
    /// rather than as a return value.
    /// </summary>
    class ServerDataAccess
    {
        /// <summary>
        /// Each method that uses it rewrites it and reads it straight away, so its value never
        /// carries over from one call to another.
        /// </summary>
        private String parameters = ""; //This will be passed when we are getting data
        /// <summary>
        /// Every command goes through this one instance, created together with the ServerDataAccess
        /// object.
        /// </summary>
        ServerCommunications ServerComms = new ServerCommunications();

        // A cardholder's text fields joined for "code|field|…": a '%' or '|' in them is sent as %25 or
        // %7C, which the server decodes, so the fields after them keep their places.
        private static String Fields(params String[] values)
        {
            // '%' is replaced before '|' on purpose. Doing '|' first would give %7C, and the later
            // '%' pass would turn that into %257C. Example: "A|B%" becomes "A%7CB%25". A null
            // value is sent as an empty field, so the number of fields stays fixed.
            return String.Join("|", Array.ConvertAll(values, v => (v ?? "").Replace("%", "%25").Replace("|", "%7C")));
        }

        /// <summary>
        /// Sends account then password as two fields under code 500 and returns the reply text
        /// unchanged; judging it is left to the caller.
        /// </summary>
        public String LookupEncryptedLogin(String account, String password)
        {
            parameters = account + "|" + password;
            return ServerComms.SendCommandToServer("500", parameters);
        }

        public String LookupAdminID(String account)
        {
            //Look up an Admin by account name
            parameters = account;
            // The account name alone is the whole argument string, so no separator is added.
            return ServerComms.SendCommandToServer("501", parameters);
        }

        /// <summary>
        /// Same single-argument pattern as LookupAdminID, with code 502; the reply is returned as
        /// is.
        /// </summary>
        public String LookupAdminFirstName(String adminName)
        {
            parameters = adminName;
            return ServerComms.SendCommandToServer("502", parameters);
        }

        /// <summary>
        /// Same as LookupAdminFirstName but with code 503.
        /// </summary>
        public String LookupAdminLastName(String adminName)
        {
            parameters = adminName;
            return ServerComms.SendCommandToServer("503", parameters);
        }

        /// <summary>
        /// Sends sixteen fields in a fixed order, Transaction first and AdminID last, under code
        /// 504; the reply is not read.
        /// </summary>
        public void Log(String Transaction, String LogType, Int32 ActionID, string Property1, string Property2, string Property3, string Property4, String Reader, String CardID, String UserName, String DoorName, String AdminName, String Location, String UserID, String DoorID, string AdminID)
        {
            // ActionID is the only non-string argument. The others are joined as given, so only
            // their position tells the server which value is which.
            parameters = Transaction + "|" + LogType + "|" + ActionID.ToString() + "|" + Property1 + "|" + Property2 + "|" + Property3 + "|" + Property4 + "|" + Reader + "|" + 
                CardID + "|" + UserName + "|" + DoorName + "|" + AdminName + "|" + Location + "|" + UserID + "|" + DoorID + "|" + AdminID;
            ServerComms.SendCommandToServer("504", parameters);
        }

        /// <summary>
        /// Carries the same sixteen fields as Log with the hardware timestamp in front, seventeen
        /// in all, under code 512.
        /// </summary>
        public void Log2(DateTime HardwareTimestamp, String Transaction, String LogType, Int32 ActionID, string Property1, string Property2, string Property3, string Property4, String Reader, String CardID, String UserName, String DoorName, String AdminName, String Location, String UserID, String DoorID, string AdminID)
        {
            // 'hh' and 'tt' give a 12-hour clock with AM or PM, and seconds are dropped: 15:05:42
            // becomes "03:05 PM" after the month/day/year part. InvariantCulture keeps '/' and the
            // AM/PM designators the same whatever culture the client runs in.
            String htString = HardwareTimestamp.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
            parameters = htString + "|" + Transaction + "|" + LogType + "|" + ActionID.ToString() + "|" + Property1 + "|" + Property2 + "|" + Property3 + "|" + Property4 + "|" + Reader + "|" +
                CardID + "|" + UserName + "|" + DoorName + "|" + AdminName + "|" + Location + "|" + UserID + "|" + DoorID + "|" + AdminID;
            ServerComms.SendCommandToServer("512", parameters);
        }

        public Int32 NumberOfAccessLevels()
        {
            // Int32.Parse throws FormatException if the reply is not an integer, and
            // OverflowException if it is beyond Int32; no fallback value is returned.
            Int32 i = Int32.Parse(ServerComms.SendCommandToServer("505", ""));
            return i;
        }

        public System.Data.DataSet RetrieveCustomDataset(String SQL, String Table)
        {
            DataSet ds = new DataSet();
            // Two fields, the SQL text and then the table name. The reply is expected as schema,
            // '|', XML data.
            parameters = SQL + "|" + Table;
            // Only the first two pieces are read. A reply with no '|' makes result[1] throw
            // IndexOutOfRangeException.
            string[] result = ServerComms.SendCommandToServer("506", parameters).Split('|');
            string schemaString = result[0];
            string xmlString = result[1];

            StringReader sr = new StringReader(schemaString);
            // Reading the schema first gives the tables their declared columns and types, so
            // ReadXml fills those tables instead of inferring columns from the data.
            ds.ReadXmlSchema(sr);
            sr = new StringReader(xmlString);
            ds.ReadXml(sr);

            return ds;
        }

        public Int64 AddAccessLevelToDatabase(String AccessLevelName)
        {
            parameters = AccessLevelName;
            // Int64.Parse throws FormatException on a non-numeric reply.
            return Int64.Parse(ServerComms.SendCommandToServer("507", parameters));
        }

        public void AddAccessLevelRowToMatrix(String AccessLevelID, String DoorID, String DoorName, String ScheduleID, String ScheduleName)
        {
            // Five fields in the order level ID, door ID, door name, schedule ID, schedule name;
            // nothing comes back.
            parameters = AccessLevelID + "|" + DoorID + "|" + DoorName + "|" + ScheduleID + "|" + ScheduleName;
            ServerComms.SendCommandToServer("508", parameters);
        }

        public string AddDeviceToDatabase(String DeviceName, String DeviceType, String IP, String Port, String EncryptionPassword)
        {
            // Five fields, DeviceName first and EncryptionPassword last; the server's reply text
            // is returned to the caller.
            parameters = DeviceName + "|" + DeviceType + "|" + IP + "|" + Port + "|" + EncryptionPassword;
            return ServerComms.SendCommandToServer("509", parameters);
        }

        public String LookupIPByDeviceID(String deviceID)
        {
            parameters = deviceID;
            return ServerComms.SendCommandToServer("510", parameters);
        }

        public String SetClientStatus(String status)
        {
            parameters = status;
            // The status string is sent as given, and the reply is returned as text.
            return ServerComms.SendCommandToServer("511", parameters);
        }

        public void AddEventHolidayToDatabase(String HolidayName, DateTime StartDate, DateTime EndDate)
        {
            // Both ends use the same invariant 'MM/dd/yyyy hh:mm tt' format as Log2 and
            // LookupCardExpirationDate, so seconds are lost.
            String s = StartDate.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
            String es = EndDate.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);

            parameters = HolidayName + "|" + s + "|" + es;
            ServerComms.SendCommandToServer("513", parameters);
        }

        public void AddRecurringHolidayToDatabase(String Name, String StartMonth, String StartDate, String StartTime, String EndMonth, String EndDate, String EndTime)
        {
            // Month, day and time for each end go as separate, unparsed strings, with the start
            // values before the end values.
            parameters = Name + "|" + StartMonth + "|" + StartDate + "|" + StartTime + "|" + EndMonth + "|" + EndDate + "|" + EndTime;
            ServerComms.SendCommandToServer("514", parameters);
        }

        /// <summary>
        /// Checks the name against existing schedules, builds one new Schedules row against the
        /// server's schema, and uploads it. Returns false only for a name already in use; otherwise
        /// it returns true, whatever the server does with the upload.
        /// </summary>
        public Boolean AddScheduleToDatabase(String ScheduleName, String[] IntervalStart, String[] IntervalEnd, Boolean[] Mon, Boolean[] Tue, Boolean[] Wed, Boolean[] Thu, Boolean[] Fri, Boolean[] Sat, Boolean[] Sun, Boolean[] Hol)
        {
            //First make sure that this schedule name is not in use
            DataSet ds = RetrieveCustomDataset("SELECT ScheduleName FROM Schedules", "Schedules");

            for (int x = 0; x < ds.Tables[0].Rows.Count; x++)
            {
                // Both sides are trimmed, but the comparison is case-sensitive: "Night " matches
                // "Night", while "night" does not.
                if (ScheduleName.Trim() == ds.Tables[0].Rows[x][0].ToString().Trim())
                {
                    // A modal message box is shown from this data layer before returning false;
                    // the caller gets no other detail.
                    MessageBox.Show("Schedule Name is already in use");
                    return false;
                }
            }

            //Now add this
            DataSet ds2 = new DataSet();
            // Reuses command 506 with the SQL|Table layout of RetrieveCustomDataset, but only the
            // schema part of the reply is kept. As a result ds2 starts empty and ends up holding
            // just the new row.
            parameters = "SELECT * FROM Schedules;|Schedules";
            String scheam = ServerComms.SendCommandToServer("506", parameters).Split('|')[0];
            StringReader sr = new StringReader(scheam);
            ds2.ReadXmlSchema(sr);
            // If the schema names no "Schedules" table, table is null and NewRow throws
            // NullReferenceException.
            DataTable table = ds2.Tables["Schedules"];

            DataRow myRow = table.NewRow();

            // Stored trimmed, to match the trimmed comparison in the duplicate check.
            myRow["ScheduleName"] = ScheduleName.Trim();

            // Runs i from 1 to 8, filling columns Interval1Start to Interval8End and Sun1 to Hol8.
            // Each array therefore needs at least nine elements: index 0 is never read, and index
            // 8 is.
            for (int i = 1; i <= 8; i++)
            {
                // Only trailing spaces are cut from interval times. A null element throws
                // NullReferenceException here.
                myRow["Interval" + i.ToString() + "Start"] = IntervalStart[i].TrimEnd();
                myRow["Interval" + i.ToString() + "End"] = IntervalEnd[i].TrimEnd();

                // Each day flag is stored as 1 or 0 rather than true or false; for i = 3 with
                // Sun[3] true, column "Sun3" gets 1. The Trim on a digit string changes nothing.
                if (Sun[i])
                {
                    myRow["Sun" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Sun" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                if (Mon[i])
                {
                    myRow["Mon" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Mon" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                if (Tue[i])
                {
                    myRow["Tue" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Tue" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }
                if (Wed[i])
                {
                    myRow["Wed" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Wed" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                if (Thu[i])
                {
                    myRow["Thu" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Thu" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                if (Fri[i])
                {
                    myRow["Fri" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Fri" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                if (Sat[i])
                {
                    myRow["Sat" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Sat" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }

                // Holiday flags follow the same 1/0 rule, in columns Hol1 to Hol8.
                if (Hol[i])
                {
                    myRow["Hol" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 1;
                }
                else
                {
                    myRow["Hol" + i.ToString(CultureInfo.InvariantCulture).Trim()] = 0;
                }
            }

            // The row has to be in the table before GetXml runs, or the data sent would hold no
            // row.
            table.Rows.Add(myRow);

            scheam = ds2.GetXmlSchema();
            string data = ds2.GetXml();

            // Schema and data go together under code 515, in the same schema|data layout the
            // server uses in its replies.
            parameters = scheam + "|" + data;
            ServerComms.SendCommandToServer("515", parameters);
            return true;
        }

        public String SyncInterval()
        {
            // Returns the reply text unparsed; no argument is sent.
            return ServerComms.SendCommandToServer("516", "");
        }

        public System.Data.DataSet RetrieveEntireCardholdersDataset()
        {
            DataSet ds = new DataSet();
            // Same schema|data reply handling as RetrieveCustomDataset, but with an empty argument
            // string.
            string[] result = ServerComms.SendCommandToServer("517", "").Split('|');
            string schemaString = result[0];
            string xmlString = result[1];

            StringReader sr = new StringReader(schemaString);
            ds.ReadXmlSchema(sr);
            sr = new StringReader(xmlString);
            ds.ReadXml(sr);

            return ds;
        }

        public String FieldName(String field)
        {
            // The field identifier is the whole argument and the reply comes back as is;
            // SetFieldName sends a field and a name under code 584.
            return ServerComms.SendCommandToServer("518", field);
        }

        public void UpdateCardholderInformation(String Firstname, String Lastname, String Initial, String Address1, String Address2, String City, String State, String Country, 
                String Zip, String Phone1, String Phone2, String PhoneCell, String Company, String Position, String Department, String Fax, String Email, String Web, 
                String Data1, String Data2, String Data3, String Data4, String Data5, String Data6, String Data7, String Data8, String Data9, String Data10, 
                String Data11, String Data12, String Data13, String Data14, String Notes, Boolean AdminBoolean, String AdminLogin, byte[]

            AdminPassword, Boolean UpdateAdminPassword, String ID)
        {
            // BitConverter gives uppercase hex pairs joined by '-': {0x0A, 0xFF} gives "0A-FF",
            // and the Replace makes it "0AFF", two characters per byte. A null array throws
            // ArgumentNullException; an empty one gives an empty field.
            String adminpwsstring = BitConverter.ToString(AdminPassword);
            adminpwsstring = adminpwsstring.Replace("-", "");

            // 38 fields in all: the 33 escaped text fields from Firstname to Notes, AdminBoolean
            // as "True" or "False", the escaped login, the hex password, UpdateAdminPassword as
            // "True" or "False", and ID last. Only the text fields and the login pass through
            // Fields.
            parameters = Fields(Firstname, Lastname, Initial, Address1, Address2, City, State, Country,
                    Zip, Phone1, Phone2, PhoneCell, Company, Position, Department, Fax, Email, Web,
                    Data1, Data2, Data3, Data4, Data5, Data6, Data7, Data8, Data9, Data10,
                    Data11, Data12, Data13, Data14, Notes) + "|" + AdminBoolean.ToString() + "|" + Fields(AdminLogin) + "|" +
                    adminpwsstring + "|" + UpdateAdminPassword.ToString() + "|" + ID;
            // The password hex is sent even when UpdateAdminPassword is False; the reply is not
            // read.
            ServerComms.SendCommandToServer("519", parameters);
        }

        public void AddCardDatasetToDatabase(DataSet CardLevels, string CardholderID)
        {
            String schemaString = CardLevels.GetXmlSchema();
            string xmlString = CardLevels.GetXml();

            // The whole DataSet goes as schema and data, with the cardholder ID appended as a
            // third field under code 520.
            parameters = schemaString + "|" + xmlString + "|" + CardholderID;
            ServerComms.SendCommandToServer("520", parameters);
        }

        public Int64 AddCardholderToDatabase(String Firstname, String Lastname, String Initial, String Address1, String Address2, String City, String State, String Country, String Zip, 
                String Phone1, String Phone2, String PhoneCell, String Company, String Position, String Department, String Fax, String Email, String Web, String Data1, 
                String Data2, String Data3, String Data4, String Data5, String Data6, String Data7, String Data8, String Data9, String Data10, String Data11, String Data12, 
                String Data13, String Data14, String Notes, Boolean AdminBoolean, String AdminLogin, byte[] AdminPassword)
        {

            // Same hex encoding as in UpdateCardholderInformation: two uppercase characters per
            // byte, no separators.
            String adminpwsstring = BitConverter.ToString(AdminPassword);
            adminpwsstring = adminpwsstring.Replace("-", "");

            // The same 36 leading fields as UpdateCardholderInformation, without the update flag
            // and the ID.
            parameters = Fields(Firstname, Lastname, Initial, Address1, Address2, City, State, Country,
                    Zip, Phone1, Phone2, PhoneCell, Company, Position, Department, Fax, Email, Web,
                    Data1, Data2, Data3, Data4, Data5, Data6, Data7, Data8, Data9, Data10,
                    Data11, Data12, Data13, Data14, Notes) + "|" + AdminBoolean.ToString() + "|" + Fields(AdminLogin) + "|" +
                    adminpwsstring;

            // Convert.ToInt64 returns 0 for a null reply but throws FormatException for
            // non-numeric text.
            return Convert.ToInt64(ServerComms.SendCommandToServer("521", parameters));
        }

        public void SaveCardholderImage(String CardholderId, byte[] imageData)
        {
            // Base64 output uses only letters, digits, '+', '/' and '=', so it cannot break the
            // '|' layout; LoadCardholderImage reverses the encoding.
            string base64Image = Convert.ToBase64String(imageData);
            parameters = CardholderId + "|" + base64Image;
            ServerComms.SendCommandToServer("523", parameters);
        }

        public void SavePartialSyncIDs(System.Data.DataSet CardLevels)
        {
            String schemaString = CardLevels.GetXmlSchema();
            string xmlString = CardLevels.GetXml();

            // Same schema|data upload as AddCardDatasetToDatabase but with no ID field, under code
            // 522.
            parameters = schemaString + "|" + xmlString;
            ServerComms.SendCommandToServer("522", parameters);
        }

        public String LookupCardActivationDate(String Cardnumber)
        {
            return ServerComms.SendCommandToServer("524", Cardnumber);
        }

        public void CardholdersLastChangeStamp()
        {
            // Sends code 525 with no argument and ignores the reply; the Lookup…LastChange methods
            // further down read values under their own codes.
            ServerComms.SendCommandToServer("525", "");
        }

        public void DatabaseLastChangeStamp()
        {
            // Same no-argument, no-reply pattern as CardholdersLastChangeStamp, with code 526.
            ServerComms.SendCommandToServer("526", "");
        }

        public void DeleteAllCardsWithCertainCardholderID(string CardholderID)
        {
            ServerComms.SendCommandToServer("527", CardholderID);
        }

        public void DeleteCardholderByID(String ID, String Name, string AdminID)
        {
            // ID, name and the acting admin's ID, in that order.
            parameters = ID + "|" + Name + "|" + AdminID;
            ServerComms.SendCommandToServer("528", parameters);
        }

        public int NumberOfAdmins ()
        {
            Int32 i = Int32.Parse(ServerComms.SendCommandToServer("529", ""));
            return i;
        }

        public Boolean IsCardholderAdmin(String CurrentCardHolderID)
        {
            // Boolean.Parse accepts "True" or "False" in any letter case, with surrounding white
            // space, and throws FormatException on anything else, including an empty reply.
            return Boolean.Parse(ServerComms.SendCommandToServer("530", CurrentCardHolderID));
        }

        public bool CheckForAdminLogin(string AdminName, string UserID)
        {
            parameters = AdminName + "|" + UserID;
            // Admin name then user ID; the reply goes through the same Boolean.Parse rules as
            // IsCardholderAdmin.
            return Boolean.Parse(ServerComms.SendCommandToServer("531", parameters));
        }

        public Boolean CheckForCardID(string cardID)
        {
            return Boolean.Parse(ServerComms.SendCommandToServer("532", cardID));
        }

        public DataSet FillCardLevels(String CardholderIDValue)
        {
            DataSet ds = new DataSet();
            // Sends the cardholder ID and rebuilds the DataSet from the schema|data reply in the
            // same way as RetrieveCustomDataset.
            string[] result = ServerComms.SendCommandToServer("533", CardholderIDValue).Split('|');
            string schemaString = result[0];
            string xmlString = result[1];

            StringReader sr = new StringReader(schemaString);
            ds.ReadXmlSchema(sr);
            sr = new StringReader(xmlString);
            ds.ReadXml(sr);

            return ds;
        }

        public Int32 LongestCardLength()
        {
            Int32 i = Int32.Parse(ServerComms.SendCommandToServer("534", ""));
            return i;
        }

        public Byte[] LoadCardholderImage (String cardHolderID)
        {
            String response = ServerComms.SendCommandToServer("535", cardHolderID);

            // An empty reply gives an empty array; text that is not valid Base64 throws
            // FormatException.
            return Convert.FromBase64String(response);
        }

        public String RetrieveAccessLevelName(String accessLevelID)
        {
            return ServerComms.SendCommandToServer("536", accessLevelID);
        }

        public void MoveCardToNewUser(String CardID, String CardholderID)
        {
            // Card ID first, then the cardholder ID it is to belong to.
            parameters = CardID + "|" + CardholderID;
            ServerComms.SendCommandToServer("537", parameters);
        }

        public Boolean AddCard(String CardID, String CardholderID, String AccessLevel, String Status, Boolean overWrite)
        {
            // overWrite goes as "True" or "False". The reply is parsed with Boolean.Parse, so any
            // text other than true or false throws.
            parameters = CardID + "|" + CardholderID + "|" + AccessLevel + "|" + Status + "|" + overWrite.ToString();
            Boolean result = Boolean.Parse(ServerComms.SendCommandToServer("538", parameters));
            return result;
        }

        public Int32 PurgeInterval()
        {
            return Int32.Parse(ServerComms.SendCommandToServer("539", ""));
        }

        public void ChangePurgeInterval(Int32 PurgeInt)
        {
            // The interval goes as its decimal digits; the reply is not read.
            ServerComms.SendCommandToServer("540", PurgeInt.ToString());
        }

        public String LookupUnlockDelayForDoor(String DoorID)
        {
            return ServerComms.SendCommandToServer("541", DoorID);
        }

        public String LookupDeviceIDByDoorID(String DoorID)
        {
            return ServerComms.SendCommandToServer("542", DoorID);
        }

        public String LookupDeviceTypeByDeviceID(String DeviceID)
        {
            return ServerComms.SendCommandToServer("543", DeviceID);
        }

        public string GetDoorReswipeInterval(String DoorID)
        {
            return ServerComms.SendCommandToServer("544", DoorID);
        }

        public void RenameDoor (String DoorName, String ID)
        {
            // Name first, then ID: the reverse of SetUnlockDelay and the other door setters, which
            // put the door ID first.
            parameters = DoorName + "|" + ID;
            ServerComms.SendCommandToServer("545", parameters);
        }

        public void SetUnlockDelay(String DoorID, String UnlockDelay)
        {
            // Door ID first, then the delay text exactly as the caller gives it.
            parameters = DoorID + "|" + UnlockDelay;
            ServerComms.SendCommandToServer("546", parameters);
        }

        public void ChangeUnlockSchedule(String DoorID, String NewScheduleID)
        {
            // Door ID first, then the new schedule ID.
            parameters = DoorID + "|" + NewScheduleID;
            ServerComms.SendCommandToServer("547", parameters);
        }

        public void SetDoorReswipeInterval(String DoorID, String Status)
        {
            // Door ID first; the second field is sent as given, whatever the Status argument
            // holds.
            parameters = DoorID + "|" + Status;
            ServerComms.SendCommandToServer("548", parameters);
        }

        public string LookupScheduleName(string ScheduleID)
        {
            return ServerComms.SendCommandToServer("549", ScheduleID);
        }

        public void DeleteAccessLevelMatrixEntries(String AccessLevelID)
        {
            ServerComms.SendCommandToServer("550", AccessLevelID);
        }

        public void RenameAccessLevel(String AccessLevelID, String NewName)
        {
            parameters = AccessLevelID + "|" + NewName;
            ServerComms.SendCommandToServer("551", parameters);
        }

        public void UpdateSchedule(System.Data.DataSet SDataset, string ScheduleID)
        {
            String schemaString = SDataset.GetXmlSchema();
            string xmlString = SDataset.GetXml();

            // Schema and data plus the schedule ID as a third field, under code 552. Unlike
            // AddScheduleToDatabase, no name check happens here.
            parameters = schemaString + "|" + xmlString + "|" + ScheduleID;
            ServerComms.SendCommandToServer("552", parameters);
        }

        public void RenameScheduleNameInAccessLevelMatrix(String ScheduleID, String NewName)
        {
            // Schedule ID first, then the new name, under code 553.
            parameters = ScheduleID + "|" + NewName;
            ServerComms.SendCommandToServer("553", parameters);
        }


        public String SendEmail(String Subject, String Body, String EmailTo, String EmailFrom, String ccAddress)
        {
            // Five fields in subject, body, to, from, cc order under code 561; the reply text is
            // returned.
            parameters = Subject + "|" + Body + "|" + EmailTo + "|" + EmailFrom + "|" + ccAddress;
            return ServerComms.SendCommandToServer("561", parameters);
        }

        public void SaveSMTPServerInformation(String ServerName, Boolean RequiresAuthentication, String Username, String Password, String Port, Boolean EnableSSL, String EmailFrom)
        {
            // Seven fields, ServerName first and EmailFrom last, with both booleans as "True" or
            // "False".
            parameters = ServerName + "|" + RequiresAuthentication.ToString() + "|" + Username + "|" + Password + "|" + Port + "|" + EnableSSL.ToString() + "|" + EmailFrom;
            ServerComms.SendCommandToServer("562", parameters);
        }

        public void ChangeNetworkEncryptionPassword(String DeviceID, String NewPassword)
        {
            // Device ID first, then the new password as one field.
            parameters = DeviceID + "|" + NewPassword;
            ServerComms.SendCommandToServer("563", parameters);
        }

        public String LookupNetworkIDByDeviceID(string DeviceID)
        {
            return ServerComms.SendCommandToServer("564", DeviceID);
        }

        public String LookupDeviceNameByDeviceID(string DeviceID)
        {
            return ServerComms.SendCommandToServer("565", DeviceID);
        }

        public void ChangeNetworkIP(String NetworkID, String IP)
        {
            // Keyed by network ID, not device ID; LookupNetworkIDByDeviceID supplies it.
            parameters = NetworkID + "|" + IP;
            ServerComms.SendCommandToServer("566", parameters);
        }

        public void ChangeNetworkPort(String NetworkID, String Port)
        {
            // Same network-ID key as ChangeNetworkIP, with the port as the second field.
            parameters = NetworkID + "|" + Port;
            ServerComms.SendCommandToServer("567", parameters);
        }

        public void ChangeDeviceName(String DeviceID, String NewName)
        {
            // Device ID first, then the new name.
            parameters = DeviceID + "|" + NewName;
            ServerComms.SendCommandToServer("568", parameters);
        }

        public void AddCardholderEmailTrigger(String CardholderID, String Email, String Comments, string AdminID)
        {
            // Cardholder ID, email, comments and admin ID, in that order.
            parameters = CardholderID + "|" + Email + "|" + Comments + "|" + AdminID;
            ServerComms.SendCommandToServer("569", parameters);
        }

        public void AddCardIDEmailTrigger(String CardID, String Email, String Comments, string AdminID)
        {
            // Same four-field layout as AddCardholderEmailTrigger, keyed by card ID and sent under
            // code 570.
            parameters = CardID + "|" + Email + "|" + Comments + "|" + AdminID;
            ServerComms.SendCommandToServer("570", parameters);
        }

        public int NumberOfCards()
        {
            // Int32.Parse throws on non-numeric text.
            Int32 i = Int32.Parse(ServerComms.SendCommandToServer("571", ""));
            return i;
        }

        public void DeleteCardholderEmailAlertByID(String AlertID)
        {
            ServerComms.SendCommandToServer("573", AlertID);
        }

        public void DeleteCardsEmailAlertByID(String AlertID)
        {
            ServerComms.SendCommandToServer("574", AlertID);
        }

        public String LookupCardholderName(string CardID)
        {
            return ServerComms.SendCommandToServer("575", CardID);

        }

        public String LookupCardholderPhone1(string ID)
        {
            return ServerComms.SendCommandToServer("576", ID);
        }

        public String LookupCardholderPhone2(string ID)
        {
            return ServerComms.SendCommandToServer("577", ID);
        }

        public String LookupCardholderCell(string ID)
        {
            return ServerComms.SendCommandToServer("578", ID);
        }

        public String LookupCardholderEmail(string ID)
        {
            return ServerComms.SendCommandToServer("579", ID);
        }

        public void ManualPurgeHistory(DateTime CutOffDate, String AdminID)
        {
            //Change cutoffdate to a string
            String TempDate = CutOffDate.ToShortDateString();
            parameters = TempDate + "|" + AdminID;
            ServerComms.SendCommandToServer("580", parameters);
        }

        public Boolean AddCardWithExpiration(String CardID, String CardholderID, String AccessLevel, String Status, String expirationDate, Int32 cardExpires)
        {
            // expirationDate is passed as the caller's string, not formatted here; cardExpires
            // goes as its integer text. The reply follows the Boolean.Parse rules.
            parameters = CardID + "|" + CardholderID + "|" + AccessLevel + "|" + Status + "|" + expirationDate + "|" + cardExpires.ToString();
            Boolean result = Boolean.Parse(ServerComms.SendCommandToServer("581", parameters));
            return result;
        }

        public String PurgeTime()
        {
            return ServerComms.SendCommandToServer("582", "");
        }

        public void ChangePurgeTime(string PurgeTime)
        {
            ServerComms.SendCommandToServer("583", PurgeTime);
        }

        public void SetFieldName(String Field, String FieldName)
        {
            parameters = Field + "|" + FieldName;
            ServerComms.SendCommandToServer("584", parameters);
        }

        public String ExecuteScalar(String sql)
        {
            // Sends the SQL text alone under code 585 and returns the single reply string as is.
            return ServerComms.SendCommandToServer("585", sql);
        }

        public String LookupCardStatus(String CardNumber)
        {
            return ServerComms.SendCommandToServer("586", CardNumber);
        }

        public String ReturnAccessLevelNameByCardID(String CardNumber)
        {
            return ServerComms.SendCommandToServer("587", CardNumber);
        }

        public Boolean CardExpires(String CardNumber)
        {
            return Boolean.Parse(ServerComms.SendCommandToServer("588", CardNumber));
        }

        public DateTime LookupCardExpirationDate(String CardNumber)
        {
            String sDate = ServerComms.SendCommandToServer("589", CardNumber);
            // With InvariantCulture, ParseExact needs a two-digit month and day, a four-digit
            // year, a 12-hour time and AM or PM; any other shape throws FormatException. The
            // result has zero seconds and DateTimeKind.Unspecified.
            var xmlDateTime = DateTime.ParseExact(sDate, "MM/dd/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture);
            return xmlDateTime;
        }

        public String LookupPortByDeviceID(String DeviceID)
        {
            return ServerComms.SendCommandToServer("590", DeviceID);
        }

        public Int32 NumberOfDoorsByDeviceID(String DeviceID)
        {
            // Int32.Parse throws on a non-numeric reply.
            return Int32.Parse(ServerComms.SendCommandToServer("591", DeviceID));
        }

        public String RetrieveDoorName (String DeviceID, Int32 Position)
        {
            // Position is sent as its integer text after the device ID; RetrieveDoorID uses the
            // same pair under code 593.
            parameters = DeviceID + "|" + Position.ToString();
            return ServerComms.SendCommandToServer("592", parameters);
        }

        public String RetrieveDoorID(String DeviceID, Int32 Position)
        {
            parameters = DeviceID + "|" + Position.ToString();
            return ServerComms.SendCommandToServer("593", parameters);
        }

        public void DeleteAdminByID(String ID, String Name, string AdminID)
        {
            // Same ID, name, admin ID layout as DeleteCardholderByID, under code 594.
            parameters = ID + "|" + Name + "|" + AdminID;
            ServerComms.SendCommandToServer("594", parameters);
        }

        public void HardwareLastChangeStamp()
        {
            ServerComms.SendCommandToServer("595", "");
        }

        public void DeleteCard(String CardID)
        {
            ServerComms.SendCommandToServer("596", CardID);
        }

        public void DeleteEventHoliday(String HolidayID)
        {
            ServerComms.SendCommandToServer("597", HolidayID);
        }

        public void DeleteSchedule(String ScheduleID)
        {
            ServerComms.SendCommandToServer("598", ScheduleID);
        }

        public void DeleteRecurringHoliday(String HolidayID)
        {
            ServerComms.SendCommandToServer("599", HolidayID);
        }

        public void DeleteAccessLevel(String AccessLevelID, String Name, String adminID, String MachineName)
        {
            // Four fields, the last being the machine name supplied by the caller.
            parameters = AccessLevelID + "|" + Name + "|" + adminID + "|" + MachineName;
            ServerComms.SendCommandToServer("600", parameters);
        }

        public String LookupDoorNameByDoorID(String DoorID)
        {
            return ServerComms.SendCommandToServer("601", DoorID);
        }

        public String LookupDoorNumberByDoorID(String DoorID)
        {
            return ServerComms.SendCommandToServer("602", DoorID);
        }

        public void DeleteDeviceByDeviceID(String DeviceID, String AdminID)
        {
            // Device ID then the acting admin's ID.
            parameters = DeviceID + "|" + AdminID;
            ServerComms.SendCommandToServer("603", parameters);
        }

        public void DeleteNetworkByID(String ID, String AdminID)
        {
            parameters = ID + "|" + AdminID;
            ServerComms.SendCommandToServer("604", parameters);
        }

        public void AccessLevelLastChangeStamp()
        {
            ServerComms.SendCommandToServer("605", "");
        }

        public String LookupNetworkTypeByDeviceID(String DeviceID)
        {
            return ServerComms.SendCommandToServer("606", DeviceID);
        }

        public void ChangeDeviceEnabledStatus(String DeviceID, Boolean Status)
        {
            // Status goes as "True" or "False" after the device ID.
            parameters = DeviceID + "|" + Status.ToString();
            ServerComms.SendCommandToServer("607", parameters);
        }

        public bool LookupEnableStatusByDeviceID(string DeviceID)
        {
            // Only a reply that is exactly "True" after trimming gives true; "true", "False", an
            // empty reply or anything else gives false. Unlike the Boolean.Parse methods, this
            // does not throw on unexpected text.
            if (ServerComms.SendCommandToServer("608", DeviceID).Trim() == "True")
            {
                return true;
            }
            return false;
        }

        public String LookupCardholdersLastChange()
        {
            // Each of the six Lookup…LastChange methods sends no argument and returns the reply
            // text unparsed; turning it into a date is left to the caller.
            return ServerComms.SendCommandToServer("609", "");
        }

        public String LookupHardwareLastChange()
        {
            return ServerComms.SendCommandToServer("610", "");
        }

        public String LookupAccessLevelLastChange()
        {
            return ServerComms.SendCommandToServer("611", "");
        }

        public String LookupSchedulesLastChange()
        {
            return ServerComms.SendCommandToServer("612", "");
        }

        public String LookupEventHolidaysLastChange()
        {
            return ServerComms.SendCommandToServer("613", "");
        }

        public String LookupRecurringLastChange()
        {
            return ServerComms.SendCommandToServer("614", "");
        }

        public void ChangeSyncInterval(String SyncInterval)
        {
            // The interval is sent exactly as the caller's string, with no parsing or checking
            // here.
            ServerComms.SendCommandToServer("615", SyncInterval);
        }
    }
}
