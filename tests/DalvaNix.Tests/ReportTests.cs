using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;
using Microsoft.Win32;
using TORRELIOServer;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    // The report jobs as the client runs them: a generator or report form asks over the client's wire, the
    // service's own command handler answers from a database in the SQL Server stand-in, and the rows the
    // report's viewer is bound to are read back.
    // One SQL Server stand-in for the report tests, and a registry of this process's own (Mono keeps it in
    // files) so that the connection string the service reads meets no other test run.
    public sealed class ReportDatabase : IDisposable
    {
        readonly string folder = Path.Combine(Path.GetTempPath(), "dalvanix-reports-" + Guid.NewGuid().ToString("N"));
        readonly SqlServerStandIn.TdsServer sql;
        int count;

        public ReportDatabase()
        {
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"));
            sql = new SqlServerStandIn.TdsServer(Path.Combine(folder, "data"), "REPORTS", "Pw12345!", 0);
            sql.Start();
        }

        // A new database with the installer's tables, which the service is pointed at.
        public string Create()
        {
            string master = "Data Source=127.0.0.1," + sql.Port + ";User ID=sa;Password=Pw12345!;Encrypt=False";
            string name = "Reports" + ++count;
            ReportTests.Execute(master, "CREATE DATABASE " + name);
            string cs = master + ";Initial Catalog=" + name;
            string install = InstallerSource();
            foreach (Match m in Regex.Matches(install, "ExecuteNonQuery\\(\"(CREATE TABLE [^\"]+)\"\\)"))
                ReportTests.Execute(cs, m.Groups[1].Value);
            Registry.LocalMachine.CreateSubKey(@"SOFTWARE\HMSSERVER").SetValue("ConnectionString", cs);
            return cs;
        }

        // The installer's source (SQL_Operations.cs), whose statements make the databases the tests use.
        internal static string InstallerSource()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "TORRELIO.sln")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            return File.ReadAllText(Path.Combine(root, "004_TelviVan", "src", "TelviVan", "SQL_Operations.cs"));
        }

        public void Dispose()
        {
            sql.Stop();
            // Mono keeps the registry it first opened and caches its keys: dropping the key lets the next fixture make it again.
            Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\HMSSERVER", false);
            try { Directory.Delete(folder, true); } catch (IOException) { }
        }
    }

    // The report jobs as the client runs them: a generator or report form asks over the client's wire, the
    // service's own command handler answers from a database in the SQL Server stand-in, and the rows the
    // report's viewer is bound to are read back.
    [Collection("Desktop")]
    public class ReportTests : IClassFixture<ReportDatabase>, IDisposable
    {
        readonly WireServer service = new WireServer(AsynchronousSocketListener.AnswerCommand);
        readonly string cs;
        readonly string ray, ada, staff;

        public ReportTests(Desktop desktop, ReportDatabase database)
        {
            cs = database.Create();
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = service.Port;
            Execute(cs, "INSERT INTO AccessLevels (AccessLevelName) VALUES (@p0)", "Staff");
            Execute(cs, "INSERT INTO Cardholders (FirstName, LastName, Initial, AdminBoolean) VALUES (@p0, @p1, @p2, @p3)", "Ray", "Ortiz", "J", false);
            Execute(cs, "INSERT INTO Cardholders (FirstName, LastName, Initial, AdminBoolean) VALUES (@p0, @p1, @p2, @p3)", "Ada", "Lane", "", true);
            ray = Scalar("SELECT ID FROM Cardholders WHERE FirstName = @p0", "Ray");
            ada = Scalar("SELECT ID FROM Cardholders WHERE FirstName = @p0", "Ada");
            staff = Scalar("SELECT ID FROM AccessLevels WHERE AccessLevelName = @p0", "Staff");
        }

        public void Dispose()
        {
            service.Dispose();
        }

        internal static void Execute(string connection, string text, params object[] values)
        {
            using (SqlConnection c = new SqlConnection(connection))
            using (SqlCommand cmd = new SqlCommand(text, c))
            {
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, values[i]);
                c.Open();
                cmd.ExecuteNonQuery();
            }
        }

        string Scalar(string text, object value)
        {
            DataTable table = new DataTable();
            using (SqlDataAdapter adapter = new SqlDataAdapter(text, cs))
            {
                adapter.SelectCommand.Parameters.AddWithValue("@p0", value);
                adapter.Fill(table);
            }
            return Convert.ToString(table.Rows[0][0]);
        }

        void History(DateTime when, string message, string logType, int actionID, string userID, string userName)
        {
            Execute(cs, "INSERT INTO History (Timestamp, HardwareTimestamp, Message, LogType, ActionID, UserID, UserName, DoorName, Location, AdminName) VALUES (@p0, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p7)", when, message, logType, actionID, userID, userName, "Front", "");
        }

        void Card(string cardID, string holderID, string status, object expires)
        {
            Execute(cs, "INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, ExpirationDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", cardID, holderID, staff, DateTime.Now, status, expires != DBNull.Value, expires);
        }

        static void Pick(Form generator, DateTime start, DateTime end)
        {
            Field<DateTimePicker>(generator, "_DateTimePicker1").Value = start;
            Field<DateTimePicker>(generator, "DateTimePicker2").Value = end;
        }

        // Runs what opens a report modally (a handler, after the optional step before it, or the report form itself
        // when handler is null) and returns the rows its viewer shows; every window is closed again.
        internal static List<DataRow> Report(Form form, string handler, Action<Form> before = null)
        {
            List<DataRow> rows = null;
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += delegate
                {
                    foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        ReportViewer viewer = open.Controls.OfType<ReportViewer>().FirstOrDefault();
                        if (viewer != null && rows == null)
                            rows = ((BindingSource)viewer.LocalReport.DataSources[0].Value).List.Cast<DataRowView>().Select(v => v.Row).ToList();
                        open.DialogResult = DialogResult.Cancel;
                    }
                };
                timer.Start();
                if (handler == null)
                    form.ShowDialog();
                else
                {
                    if (before != null)
                        before(form);
                    form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
                }
            }
            return rows;
        }

        [Fact]
        public void CustomActivityReportShowsTheEventsOfTheDateRange()
        {
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", "Success", 400, ray, "Ortiz, Ray");
            History(DateTime.Today.AddDays(-7), "Access granted, ID: 200", "Success", 400, ray, "Ortiz, Ray");   // the first day's midnight
            History(DateTime.Now.AddDays(-30), "Access denied, invalid ID: 9", "Fail", 401, "", "");
            using (Generator_CustomActivityReport generator = new Generator_CustomActivityReport())
            {
                Pick(generator, DateTime.Now.AddDays(-7), DateTime.Now);
                List<DataRow> rows = Report(generator, "OKButton_Click");
                Assert.Equal(new[] { "Access granted, ID: 100", "Access granted, ID: 200" }, rows.Select(r => r["Message"]));
                Assert.Equal("Ortiz, Ray", rows[0]["UserName"]);
            }
        }

        [Fact]
        public void VisitCountReportCountsGrantedAccessesPerUserInTheRange()
        {
            History(DateTime.Now.AddDays(-2), "Access granted, ID: 100", "Success", 400, ray, "Ortiz, Ray");
            History(DateTime.Now.AddDays(-1), "Access granted, ID: 100", "Success", 400, ray, "Ortiz, Ray");
            History(DateTime.Now.AddDays(-1), "Access denied by schedule, ID: 100", "Fail", 402, ray, "Ortiz, Ray");
            History(DateTime.Now.AddDays(-20), "Access granted, ID: 300", "Success", 400, ada, "Lane, Ada");
            using (Generator_VisitsReport generator = new Generator_VisitsReport())
            {
                Pick(generator, DateTime.Now.AddDays(-7), DateTime.Now);
                DataRow visits = Report(generator, "OKButton_Click").Single();
                Assert.Equal("Ortiz, Ray", visits["UserName"]);
                Assert.Equal(2, visits["Visits"]);
            }
        }

        [Fact]
        public void CardsByExpirationDateShowsTheCardsExpiringInTheRangeWithNamesAndLevels()
        {
            Card("100", ray, "Active", DateTime.Now.AddDays(10));
            Card("200", ray, "Active", DateTime.Now.AddDays(90));
            Card("300", ada, "Active", DBNull.Value);
            using (Generator_CardsExpirationReport generator = new Generator_CardsExpirationReport())
            {
                Pick(generator, DateTime.Now, DateTime.Now.AddMonths(1));
                DataRow card = Report(generator, "OKButton_Click").Single();
                Assert.Equal("100", card["CardID"]);
                Assert.Equal("Ortiz, Ray", card["CardholderID"]);
                Assert.Equal("Staff", card["AccessLevel"]);
            }
        }

        [Fact]
        public void UsersWithCardsListsEachUserWithItsCards()
        {
            Card("100", ray, "Active", DBNull.Value);
            Card("200", ray, "Lost", DBNull.Value);
            Card("300", ada, "Active", DBNull.Value);
            using (ReportForm_CHwCards report = new ReportForm_CHwCards())
            {
                DataRow user = Report(report, null).Single();
                Assert.Equal("Ortiz", user["LastName"].ToString().Trim());
                Assert.Equal("100 - Active - Staff, 200 - Lost", user["Cards"]);
            }
        }
    }
}
