/*
 * Drives the client's remaining report generators, report forms and settings forms through their
 * own private handlers, against a new database made for each test by ReportDatabase.Create. The
 * constructor seeds the data and points the static Global.ServerLocation and Global.CommandPort at
 * this instance's WireServer, so every request a form sends is answered by the service's
 * AnswerCommand from that database. Reports are read through ReportTests.Report, which returns the
 * rows bound to the first modal viewer and cancels every modal window. Other forms are driven with
 * Desktop's Click and Field helpers, and the strings Click returns are compared with expected
 * texts. Tests that touch sync, purge or SMTP settings must call Settings first, because a new
 * database holds none of those rows.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using TORRELIOServer;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    // The other report jobs and the settings jobs as the client runs them: the form's own handlers ask over the
    // client's wire, the service's command handler answers from a database in the SQL Server stand-in, and the
    // rows a report is bound to, or the settings the database then holds, are read back.
    [Collection("Desktop")]
    public class SettingsJobsTests : IClassFixture<ReportDatabase>, IDisposable
    {
        /// <summary>
        /// The service under test: its Port is copied into Global.CommandPort in the constructor,
        /// and Dispose stops it after each test.
        /// </summary>
        readonly WireServer service = new WireServer(AsynchronousSocketListener.AnswerCommand);
        /// <summary>
        /// Connection string of this test's own database; Create has already written it into the
        /// registry key the service reads.
        /// </summary>
        readonly string cs;
        /// <summary>
        /// Seeded IDs, kept as the trimmed strings Value returns, so they can be compared with
        /// other Value results and passed as query parameters.
        /// </summary>
        readonly string ray, ada, staff, front;

        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets a new database (Reports1,
        /// Reports2, ...) on the shared server. The Desktop collection keeps these tests from
        /// running at the same time as others that use the static Global settings.
        /// </summary>
        public SettingsJobsTests(Desktop desktop, ReportDatabase database)
        {
            cs = database.Create();
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = service.Port;
            Sql("INSERT INTO AccessLevels (AccessLevelName) VALUES (@p0)", "Staff");
            // Only the second cardholder is an administrator with a login; the phone and email of
            // the first show up in the extended card report.
            Sql("INSERT INTO Cardholders (FirstName, LastName, Initial, Phone1, Email, AdminBoolean, AdminLogin) VALUES ('Ray', 'Ortiz', 'J', '555-1', 'ray@example.com', 0, '')");
            Sql("INSERT INTO Cardholders (FirstName, LastName, Initial, Phone1, Email, AdminBoolean, AdminLogin) VALUES ('Ada', 'Lane', '', '555-2', 'ada@example.com', 1, 'ada')");
            // The device's NetworkID '1' and the door's DeviceID 1 point at the first identity
            // value of a new database, which links network, device and door.
            Sql("INSERT INTO Networks (Name, Type, IP, Port) VALUES ('Net', '1', '127.0.0.1', '1')");
            Sql("INSERT INTO Devices (DeviceName, DeviceType, NetworkID, Enabled) VALUES ('Lobby', '100', '1', 1)");
            Sql("INSERT INTO Doors (DoorName, DoorNumber, UnlockDelay, DeviceID, MediaType) VALUES ('Front', '0', '5', 1, 'CARD')");
            ray = Value("SELECT ID FROM Cardholders WHERE FirstName = 'Ray'");
            ada = Value("SELECT ID FROM Cardholders WHERE FirstName = 'Ada'");
            staff = Value("SELECT ID FROM AccessLevels");
            front = Value("SELECT DoorID FROM Doors");
            // The client acts as the administrator cardholder seeded above.
            Global.AdminID = ada;
        }

        /// <summary>
        /// The client-options test writes ClientParameters.txt beside the program; deleting it
        /// keeps those options out of later tests.
        /// </summary>
        public void Dispose()
        {
            service.Dispose();
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings", "ClientParameters.txt"));
        }

        void Sql(string text, params object[] values)
        {
            ReportTests.Execute(cs, text, values);
        }

        /// <summary>
        /// Returns the first cell of the first row, trimmed so that fixed-width CHAR values compare
        /// with plain text, or null when the query yields no rows; the deletion checks rely on that
        /// null.
        /// </summary>
        string Value(string sql)
        {
            DataTable table = new DataTable();
            using (SqlDataAdapter adapter = new SqlDataAdapter(sql, cs))
                adapter.Fill(table);
            return table.Rows.Count == 0 ? null : Convert.ToString(table.Rows[0][0]).Trim();
        }

        /// <summary>
        /// The same time goes into Timestamp and HardwareTimestamp, and LogType is always
        /// 'MESSAGE'. The user name and DoorID are filled only for the non-administrator
        /// cardholder, so only that user's events match the by-user and by-door generators;
        /// administrator events carry adminID instead.
        /// </summary>
        void History(DateTime when, string message, int actionID, string userID, string adminID)
        {
            Sql("INSERT INTO History (Timestamp, HardwareTimestamp, Message, LogType, ActionID, UserID, UserName, DoorID, DoorName, AdminID, AdminName, Location) VALUES (@p0, @p0, @p1, 'MESSAGE', @p2, @p3, @p4, @p5, 'Front', @p6, '', '')",
                when, message, actionID, userID, userID == ray ? "Ortiz, Ray" : "", userID == ray ? front : "", adminID);
        }

        /// <summary>
        /// Adds one Active card at the Staff level. CardExpires is true exactly when a date is
        /// passed instead of DBNull.Value, and ExpirationDate gets that date or NULL.
        /// </summary>
        void Card(string cardID, string holderID, object expires)
        {
            Sql("INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, ExpirationDate) VALUES (@p0, @p1, @p2, @p3, 'Active', @p4, @p5)", cardID, holderID, staff, DateTime.Now, expires != DBNull.Value, expires);
        }

        // A generator whose Load lists what can be ticked and sets the range to the last week: the item with the
        // given text is ticked and Generate pressed.
        static List<DataRow> Generate(Form generator, string item)
        {
            // Report runs this step and then invokes OKButton_Click. IndexOf needs the exact
            // display text, trailing space included; an absent item gives -1, and SetItemChecked
            // then throws.
            return ReportTests.Report(generator, "OKButton_Click", g =>
            {
                // Load must run first, because it fills the list that the next line searches.
                Click(g, "CustomActivityReport_Load");
                CheckedListBox list = Field<CheckedListBox>(g, "_CardHoldersSelection");
                list.SetItemChecked(list.Items.IndexOf(item), true);
            });
        }

        [Fact]
        public void QuickActivityReportShowsTheHistoryNewestFirst()
        {
            // The stored login message ends in a space, but the expected text does not, so the
            // rows hold the message without that space.
            History(DateTime.Now.AddDays(-3), "Client logged in. ", 1000, "", ada);
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            // The menu handler opens the report directly, so no step runs before it.
            using (Main main = new Main())
                Assert.Equal(new[] { "Access granted, ID: 100", "Client logged in." }, ReportTests.Report(main, "MenuItem121_Click_1").Select(r => r["Message"]));
        }

        [Fact]
        public void CustomActivityFailuresOnlyListsTheFailuresOldestFirstWhenUnticked()
        {
            // One granted access and two failures (LogType 'FAIL', ActionID 401) from one and two
            // days ago. With FailuresOnly ticked and _OrderCheckBox cleared, the expected rows are
            // "denied 2" and then "denied 1", oldest first.
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            foreach (int days in new[] { 1, 2 })
                Sql("INSERT INTO History (Timestamp, HardwareTimestamp, Message, LogType, ActionID) VALUES (@p0, @p0, @p1, 'FAIL', 401)", DateTime.Now.AddDays(-days), "denied " + days);
            using (Generator_CustomActivityReport generator = new Generator_CustomActivityReport())
                Assert.Equal(new[] { "denied 2", "denied 1" }, ReportTests.Report(generator, "OKButton_Click", g =>
                {
                    Click(g, "CustomActivityReport_Load");
                    Field<CheckBox>(g, "FailuresOnly").Checked = true;
                    Field<CheckBox>(g, "_OrderCheckBox").Checked = false;
                }).Select(r => r["Message"]));
        }

        [Fact]
        public void AdministratorActivityShowsTheTickedAdministratorsEventsOfTheRange()
        {
            // Of the administrator's two events, only the login one day ago falls inside the last
            // week that Load sets. The logout 30 days ago is left out, and so is the access event,
            // which has no AdminID.
            History(DateTime.Now.AddDays(-1), "Client logged in. ", 1000, "", ada);
            History(DateTime.Now.AddDays(-30), "Client logged out.", 2000, "", ada);
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            // The administrator's item reads "Lane, Ada " with a trailing space, because her
            // initial is empty.
            using (Generator_CustomActivityReportByAdmin generator = new Generator_CustomActivityReportByAdmin())
                Assert.Equal("Client logged in.", Generate(generator, "Lane, Ada ").Single()["Message"]);
        }

        [Fact]
        public void CredentialActivityByUserShowsTheTickedUsersEventsOfTheRange()
        {
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            History(DateTime.Now.AddDays(-1), "Client logged in. ", 1000, "", ada);
            // With nothing ticked, Report returns null: no modal window with a viewer opened
            // before the handler returned.
            using (Generator_CustomActivityReportByCardholder none = new Generator_CustomActivityReportByCardholder())
                Assert.Null(ReportTests.Report(none, "OKButton_Click", g => Click(g, "CustomActivityReport_Load")));   // none ticked: no report
            using (Generator_CustomActivityReportByCardholder generator = new Generator_CustomActivityReportByCardholder())
            {
                // The item text joins the last name, the first name and the initial.
                DataRow row = Generate(generator, "Ortiz, Ray J").Single();
                Assert.Equal("Access granted, ID: 100", row["Message"]);
                Assert.Equal("Ortiz, Ray", row["UserName"]);
            }
        }

        [Fact]
        public void CredentialActivityByDoorShowsTheTickedDoorsEventsOfTheRange()
        {
            // Only the access event carries a DoorID, so ticking the door yields that row alone.
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            History(DateTime.Now.AddDays(-1), "Client logged in. ", 1000, "", ada);
            using (Generator_CustomActivityReportByDoor generator = new Generator_CustomActivityReportByDoor())
                Assert.Equal("Access granted, ID: 100", Generate(generator, "Front").Single()["Message"]);
        }

        [Fact]
        public void EmailActivityShowsTheEmailEvents()
        {
            // Only the row with ActionID 1044 is expected; nothing is ticked, and only Load runs
            // before OK is pressed.
            History(DateTime.Now.AddDays(-1), "Email alert sent to ops@example.com", 1044, ray, "");
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", 400, ray, "");
            using (Generator_CustomActivityReportEmail generator = new Generator_CustomActivityReportEmail())
                Assert.Equal("Email alert sent to ops@example.com", ReportTests.Report(generator, "OKButton_Click", g => Click(g, "CustomActivityReport_Load")).Single()["Message"]);
        }

        [Fact]
        public void UserReportsListTheUsersCondensedAndCompleteWithResolvedNames()
        {
            // The condensed report lists both users sorted by last name. In the complete report
            // the LastName column holds the resolved "last, first" name, and the row is found by
            // first name.
            Assert.Equal(new[] { "Lane", "Ortiz" }, ReportTests.Report(new ReportForm_Cardholder(), null).Select(r => r["LastName"].ToString().Trim()));
            DataRow ortiz = ReportTests.Report(new ReportForm_CHComplete(), null).Single(r => r["FirstName"].ToString().Trim() == "Ray");
            Assert.Equal("Ortiz, Ray", ortiz["LastName"]);
            Assert.Equal("555-1", ortiz["Phone1"].ToString().Trim());
        }

        [Fact]
        public void AdministratorReportsListOnlyTheAdministrators()
        {
            // Both cardholders get a card, but only the administrator appears in the administrator
            // reports; the with-cards column is formatted as "card - status - level".
            Card("300", ada, DBNull.Value);
            Card("100", ray, DBNull.Value);
            Assert.Equal("Lane", ReportTests.Report(new ReportForm_AdminCondensed(), null).Single()["LastName"].ToString().Trim());
            Assert.Equal("300 - Active - Staff", ReportTests.Report(new ReportForm_AwCards(), null).Single()["Cards"]);
            Assert.Equal("Lane, Ada", ReportTests.Report(new ReportForm_AdminComplete(), null).Single()["LastName"]);
        }

        [Fact]
        public void CardReportsShowNamesLevelsAndContactsOfTheCards()
        {
            // One card expires in ten days and one has no expiry. The complete report lists both
            // and is sorted here because its order isn't asserted; the extended generator, using
            // the range Load sets, shows only the dated card together with the holder's contacts.
            Card("100", ray, DateTime.Now.AddDays(10));
            Card("300", ada, DBNull.Value);
            using (Main main = new Main())
            {
                List<DataRow> all = ReportTests.Report(main, "CardsReportComplete_Click");
                Assert.Equal(new[] { "100 Ortiz, Ray Staff", "300 Lane, Ada Staff" }, all.Select(r => r["CardID"] + " " + r["CardholderID"] + " " + r["AccessLevel"]).OrderBy(t => t));
            }
            using (Generator_CardsExpirationReportExtended generator = new Generator_CardsExpirationReportExtended())
            {
                DataRow card = ReportTests.Report(generator, "OKButton_Click", g => Click(g, "CustomActivityReport_Load")).Single();
                Assert.Equal("100 Ortiz, Ray Staff 555-1 ray@example.com", string.Join(" ", card["CardID"].ToString().Trim(), card["CardholderID"], card["AccessLevel"], card["Phone1"], card["Email"]));
            }
        }

        [Fact]
        public void HolidayReportsShowTheHolidaysWithRecurringDatesAndTimesWritten()
        {
            // Event holidays store real dates. Recurring holidays store month, day and HHMM time
            // as text, which the report writes as MM/DD and HH:MM; for example '1', '1', '0000'
            // becomes "01/01 00:00", and '1', '2', '0930' becomes "01/02 09:30".
            Sql("INSERT INTO EventHolidays (Name, StartDate, EndDate) VALUES ('Closure', @p0, @p1)", new DateTime(2026, 12, 24), new DateTime(2026, 12, 27));
            Sql("INSERT INTO RecurringHolidays (Name, StartMonth, StartDate, StartTime, EndMonth, EndDate, EndTime) VALUES ('New Year', '1', '1', '0000', '1', '2', '0930')");
            Assert.Equal("Closure", ReportTests.Report(new ReportForm_EventHolidays(), null).Single()["Name"].ToString().Trim());
            DataRow recurring = ReportTests.Report(new ReportForm_RecurringHolidays(), null).Single();
            Assert.Equal("01/01 00:00 01/02 09:30", string.Join(" ", recurring["StartDate"], recurring["StartTime"], recurring["EndDate"], recurring["EndTime"]));
        }

        [Fact]
        public void DeviceAndDoorReportsShowTheDoorsWithTheirController()
        {
            // The first two columns of the only row: the device name, then the door name.
            Assert.Equal("Lobby Front", string.Join(" ", ReportTests.Report(new ReportForm_Devices(), null).Single().ItemArray.Take(2).Select(v => v.ToString().Trim())));
            using (Main main = new Main())
                Assert.Equal("Front", ReportTests.Report(main, "DoorsReport_Click_1").Single()["DoorName"]);
        }

        // The rows the installer and the service's start-up check give a new database for these settings.
        void Settings()
        {
            // A value of 0 means sync and automatic purge are off; the purge time is stored with a
            // colon.
            foreach (string p in new[] { "('SyncInterval', '0')", "('PurgeInterval', '0')", "('PurgeTime', '12:00')" })
                Sql("INSERT INTO DatabaseParameters (Parameter, Value) VALUES " + p);
            // Adds the EmailFrom column that the SMTP form reads and writes, then one row with
            // port 587 and authentication on, which Load is expected to show.
            Sql("ALTER TABLE SMTPServerConfig ADD EmailFrom CHAR(500)");
            Sql("INSERT INTO SMTPServerConfig (ServerName, Port, RequiresAuthentication, EnableSSL) VALUES ('', '587', 'True', 'False')");
        }

        /// <summary>
        /// The name is concatenated into the query text, so it must not contain a quote.
        /// </summary>
        string Parameter(string name)
        {
            return Value("SELECT Value FROM DatabaseParameters WHERE Parameter = '" + name + "'");
        }

        [Fact]
        public void SmtpSettingsAreLoadedSavedAndATestEmailArrives()
        {
            Settings();
            // Debian's aiosmtpd, which prints each message it takes, on a free port.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            string port = ((IPEndPoint)free.LocalEndpoint).Port.ToString();
            free.Stop();
            // -u unbuffers Python's output, so each received line reaches the redirected stream
            // while the process runs; -l sets the listening address.
            using (Process smtp = Process.Start(new ProcessStartInfo("/usr/bin/python3", "-u -m aiosmtpd -n -l 127.0.0.1:" + port) { UseShellExecute = false, RedirectStandardOutput = true }))
            using (EmailSMTPConfigClass form = new EmailSMTPConfigClass())
            {
                try
                {
                    // Load fills the form from the SMTPServerConfig row that Settings wrote.
                    Click(form, "EmailSMTPConfigClass_Load");
                    Assert.Equal("587", Field<TextBox>(form, "Port").Text);
                    Assert.True(Field<CheckBox>(form, "_RequiresAuthentication").Checked);
                    Field<CheckBox>(form, "_RequiresAuthentication").Checked = false;
                    Field<TextBox>(form, "ServerName").Text = "127.0.0.1";
                    Field<TextBox>(form, "Port").Text = port;
                    Field<TextBox>(form, "EmailFrom").Text = "doors@example.com";
                    // The process starts asynchronously, so the test polls up to 100 times at 100
                    // ms (about ten seconds) until the server accepts a connection.
                    for (int i = 0; i < 100 && !Connects(int.Parse(port)); i++)
                        System.Threading.Thread.Sleep(100);
                    // The recipient dialog, then the delivery message.
                    Assert.Equal(new[] { "Email sent successfully." }, Click(form, "SendTestEmail_Click", fill: f =>
                    {
                        Field<TextBox>(f, "_Email").Text = "ops@example.com";
                        Click(f, "SendButton_Click");
                    }).Skip(1));
                    // Sending also saved the form: the port as typed, authentication as the text
                    // "False", and the sender.
                    Assert.Equal("127.0.0.1 " + port + " False doors@example.com", string.Join(" ", new[] { "ServerName", "Port", "RequiresAuthentication", "EmailFrom" }.Select(c => Value("SELECT " + c + " FROM SMTPServerConfig"))));
                    string mail = "", line;
                    // Reads the server's output until the test message's body text appears or the
                    // stream ends; the recipient typed in the dialog must be in the collected
                    // text.
                    while (!mail.Contains("SMTP server settings are valid") && (line = smtp.StandardOutput.ReadLine()) != null)
                        mail += line + "\n";
                    Assert.Contains("To: ops@example.com", mail);
                }
                finally
                {
                    // Killing the process in finally stops the server even when an assertion above
                    // throws.
                    smtp.Kill();
                }
            }
        }

        /// <summary>
        /// Returns true once a TCP connection succeeds; the SocketException raised while nothing is
        /// listening gives false.
        /// </summary>
        static bool Connects(int port)
        {
            try
            {
                using (new TcpClient("127.0.0.1", port))
                    return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }

        [Fact]
        public void EmailAlertTriggersAreCreatedByUserAndByCardAndDeleted()
        {
            // The by-card trigger form is never given a card choice, yet it is expected to store
            // card 100, the only card in the database.
            Card("100", ray, DBNull.Value);
            using (EmailTriggerByCardholderClass form = new EmailTriggerByCardholderClass())
            {
                Click(form, "EmailTriggerByCardholderClass_Load");
                // Combo items read "last, first initial".
                Field<ComboBox>(form, "CardholderComboBox").SelectedItem = "Ortiz, Ray J";
                form.RecipientsEmailAddress.Text = "ops@example.com";
                Field<TextBox>(form, "EmailComments").Text = "night shift";
                Click(form, "OKButton_Click");
            }
            using (EmailTriggerByIDClass form = new EmailTriggerByIDClass())
            {
                Click(form, "EmailTriggerByIDClass_Load");
                form.RecipientsEmailAddress.Text = "desk@example.com";
                Click(form, "OKButton_Click");
            }
            // The by-user trigger stores the cardholder ID, the recipient and the comments.
            Assert.Equal(ray + " ops@example.com night shift", string.Join(" ", new[] { "CardholderID", "Email", "Comments" }.Select(c => Value("SELECT " + c + " FROM EmailAlertsCardholders"))));
            Assert.Equal("100 desk@example.com", Value("SELECT CardID FROM EmailAlertsCards") + " " + Value("SELECT Email FROM EmailAlertsCards"));
            using (EmailTriggerRemovalClass form = new EmailTriggerRemovalClass())
            {
                Click(form, "EmailTriggerRemovalClass_Load");
                // The removal form first lists cardholder triggers as "name - email: comments",
                // and the first OK deletes the shown trigger. RadioButton2 switches to card
                // triggers, whose empty comment leaves "card - email: ", and after the second
                // deletion OK is disabled.
                Assert.Equal("Ortiz, Ray - ops@example.com: night shift", Field<ComboBox>(form, "TriggerComboBox").Text);
                Click(form, "OKButton_Click");
                form.RadioButton2.Checked = true;
                Assert.Equal("100 - desk@example.com: ", Field<ComboBox>(form, "TriggerComboBox").Text);
                Click(form, "OKButton_Click");
                Assert.False(form.OKButton.Enabled);
            }
            // A null from Value means no row is left in either table.
            Assert.Null(Value("SELECT AlertID FROM EmailAlertsCardholders"));
            Assert.Null(Value("SELECT AlertID FROM EmailAlertsCards"));
        }

        // Answers a Mono save-file dialog as a user would: the name typed into its box and Save pressed.
        static Action<Form> Save(string file)
        {
            return form =>
            {
                // The shown form's private owner field holds the FileDialog. The name goes into
                // its private file-name combo box, and its private save-button handler is invoked.
                object dialog = form.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Type type = typeof(FileDialog);
                ((ComboBox)type.GetField("fileNameComboBox", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog)).Text = file;
                type.GetMethod("OnClickOpenSaveButton", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dialog, new object[] { null, EventArgs.Empty });
            };
        }

        [Fact]
        public void ManualPurgeDeletesTheHistoryBeforeTheDayAndBacksItUpWhenAsked()
        {
            // The two events lie 20 and 5 days before today, on either side of the 10-day cutoff
            // set below.
            History(DateTime.Today.AddDays(-20), "old", 1000, "", ada);
            History(DateTime.Today.AddDays(-5), "recent", 1000, "", ada);
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            using (HistoryPurge form = new HistoryPurge())
            {
                Click(form, "HistoryPurge_Load");
                Field<DateTimePicker>(form, "ClockDate").Value = DateTime.Today.AddDays(-10);
                Field<CheckBox>(form, "BackupToXML").Checked = true;
                // The confirmation is answered Yes and the save dialog is filled through Save, so
                // the purge writes its backup to the named file.
                Click(form, "OKButton_Click", DialogResult.Yes, fill: Save(file));
            }
            // Only the event after the cutoff remains.
            Assert.Equal("recent", Value("SELECT Message FROM History WHERE ActionID = 1000"));
            DataSet saved = new DataSet();
            // The backup is DataSet XML with a History table that holds the single deleted row.
            saved.ReadXml(file);
            File.Delete(file);
            Assert.Equal("old", saved.Tables["History"].Rows.Cast<DataRow>().Single()["Message"].ToString().Trim());
        }

        [Fact]
        public void AutomaticPurgeDaysAndTimeAreSavedOnTheService()
        {
            Settings();
            using (PurgeIntervalForm form = new PurgeIntervalForm())
            {
                Click(form, "SystemOptionsForm_Load");
                Assert.False(form.AutoPurgeEnabledCheckBox.Checked);
                // A stored interval of 0 loads unticked, and the stored "12:00" is shown without
                // its colon.
                Assert.Equal("1200", form.PurgeTime.Text);
                form.AutoPurgeEnabledCheckBox.Checked = true;
                form.DaysText.Text = "30";
                form.PurgeTime.Text = "0230";
                // A valid save shows no text; the new time is stored as typed ("0230").
                Assert.Empty(Click(form, "OKButton_Click"));
            }
            Assert.Equal("30 0230", Parameter("PurgeInterval") + " " + Parameter("PurgeTime"));
        }

        [Fact]
        public void AutomaticSyncIsSavedOffEveryNMinutesOrDailyAndLoadedBack()
        {
            Settings();
            // Three saves in turn: every 15 minutes, daily at 07:30, and off. HoursText gets the
            // setting without its colon ("07:30" becomes "0730"), and the stored value is expected
            // to equal the setting, colon included; off is stored as "0".
            foreach (string setting in new[] { "15", "07:30", "0" })
                using (AutoSyncConfigForm form = new AutoSyncConfigForm())
                {
                    Click(form, "AutoSyncConfigForm_Load");
                    form.EnableAutoSync.Checked = setting != "0";
                    Field<RadioButton>(form, "SyncByTime").Checked = setting.Contains(":");
                    Field<RadioButton>(form, "SyncByMinute").Checked = !setting.Contains(":");
                    // In the daily case a nonzero count is left in the minutes box; the next test
                    // shows that 0 minutes is refused while sync is enabled.
                    form.MinutesText.Text = setting.Contains(":") ? "3" : setting;
                    Field<TextBox>(form, "HoursText").Text = setting.Replace(":", "");
                    Assert.Empty(Click(form, "OKButton_Click"));
                    Assert.Equal(setting, Parameter("SyncInterval"));
                }
            // After the last save of "0", Load shows auto sync as off.
            using (AutoSyncConfigForm form = new AutoSyncConfigForm())
            {
                Click(form, "AutoSyncConfigForm_Load");
                Assert.False(form.EnableAutoSync.Checked);
            }
        }

        [Fact]
        public void SyncAndPurgeRefuseZeroAndTimesPastTheDay()
        {
            Settings();
            using (AutoSyncConfigForm form = new AutoSyncConfigForm())
            {
                Click(form, "AutoSyncConfigForm_Load");
                form.EnableAutoSync.Checked = true;
                // Each refused save returns a single text: 0 minutes, the daily time 2460, and
                // purge time 2400. None of them changes the rows Settings wrote, as the last
                // assertion checks.
                form.MinutesText.Text = "0";
                Assert.Contains("less than 1 minute", Click(form, "OKButton_Click").Single());
                Field<RadioButton>(form, "SyncByTime").Checked = true;
                Field<TextBox>(form, "HoursText").Text = "2460";
                Assert.Contains("Time is invalid", Click(form, "OKButton_Click").Single());
            }
            using (PurgeIntervalForm form = new PurgeIntervalForm())
            {
                Click(form, "SystemOptionsForm_Load");
                form.PurgeTime.Text = "2400";
                Assert.Contains("time is invalid", Click(form, "OKButton_Click").Single());
            }
            Assert.Equal("0 0 12:00", Parameter("SyncInterval") + " " + Parameter("PurgeInterval") + " " + Parameter("PurgeTime"));
        }

        [Fact]
        public void ClientOptionsAreSavedAndTakeEffect()
        {
            using (Main main = new Main())
            {
                // MenuItem14 opens the client options dialog, which the fill step sets and
                // confirms; the options land as key=value lines in Settings/ClientParameters.txt
                // beside the program.
                Click(main, "MenuItem14_Click", fill: f =>
                {
                    Field<CheckBox>(f, "_TimeoutEnabled").Checked = true;
                    Field<NumericUpDown>(f, "TimeoutMinutes").Value = 1;
                    Field<CheckBox>(f, "EnableCardOrders").Checked = true;
                    Field<CheckBox>(f, "ShowCardsInCardholderTree").Checked = true;
                    Field<CheckBox>(f, "EnableLegacy").Checked = true;
                    Click(f, "OKButton_Click");
                });
                Assert.Subset(new HashSet<string>(File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings", "ClientParameters.txt"))),
                    new HashSet<string> { "ClientTimeoutEnabled=True", "ClientTimeout=1", "EnableCardOrders=True", "ShowCardsInCardholderTree=True", "EnableLegacy=True" });
                // With an operator logged in, the counter at 59 and a one-minute timeout, one tick
                // logs the operator out and writes "Client logged out." to History.
                main.OperatorLoggedIn = true;
                Global.InactivityTimer = 59;
                Click(main, "ClientInactivityTimer_Tick");
                Assert.False(main.OperatorLoggedIn);
                Assert.Equal("Client logged out.", Value("SELECT Message FROM History"));
                // With card orders enabled, toolbar button 5 leads to a window answered with
                // Cancel, and the only text Click returns is the card-ordering one.
                Assert.Equal(new[] { "Order Cards, Fobs or Wafers" }, Click(main, "ToolBar1_ButtonClick", DialogResult.Cancel, new ToolBarButtonClickEventArgs(Field<ToolBarButton>(main, "ToolBarButton5"))));
            }
        }

        [Fact]
        public void HelpShipsBesideTheProgramAndAnswersWhatIsAndAbout()
        {
            // The help page must be beside the program. Each listed help menu handler returns a
            // single text starting with "A", and after Load the About form's version label shows
            // Application.ProductVersion.
            Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORRELIOHelp.htm")));
            using (Main main = new Main())
                foreach (string item in new[] { "MenuItem77_Click", "MenuItem66_Click", "MenuItem122_Click", "MenuItem123_Click", "MenuItem64_Click", "MenuItem70_Click", "MenuItem71_Click", "MenuItem65_Click", "MenuItem15_Click" })
                    Assert.StartsWith("A", Click(main, item).Single());
            using (AboutForm about = new AboutForm())
            {
                Click(about, "AboutForm_Load");
                Assert.Equal("Version " + Application.ProductVersion, Field<Label>(about, "VersionLabel").Text);
            }
        }
    }
}
