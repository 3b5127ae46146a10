/*
 * Checks how the DalvaNix client's forms treat replies from a scripted command server. Each test
 * builds the server's answer, and Serve starts a WireServer with it and points
 * Global.ServerLocation and Global.CommandPort at it. The test then drives a form through its
 * handlers or methods and checks the grid colours, the requests sent or the filtered dataset.
 * Reply turns a DataTable into schema text and XML text joined by "|". Table builds tables whose
 * columns are strings except a DateTime Timestamp. Dispose deletes the client's settings file so
 * parameters saved by one test do not reach the next.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    // Rules the forms apply to what the server sends back: the door colours of the status grid, the
    // automatic-purge days and the Email Activity date range.
    [Collection("Desktop")]
    public class SlipRulesTests : IDisposable
    {
        /// <summary>
        /// xUnit supplies the shared Desktop fixture through this parameter; the body needs nothing
        /// from it.
        /// </summary>
        public SlipRulesTests(Desktop desktop)
        {
        }

        public void Dispose()
        {
            // Removes the settings file after each test so the next one loads defaults rather than
            // values saved here.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings", "ClientParameters.txt"));
        }

        /// <summary>
        /// The server is created first because its port is only known once it listens. Callers
        /// dispose the returned server to stop it.
        /// </summary>
        static WireServer Serve(Func<string, string> answer)
        {
            WireServer server = new WireServer(answer);
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = server.Port;
            return server;
        }

        // A 506 reply as the service writes it: schema|xml.
        static string Reply(DataTable table)
        {
            DataSet ds = new DataSet();
            // A DataTable can belong to only one DataSet, and Reply runs once per request with the
            // same table, so adding the original a second time would throw; a copy is added
            // instead.
            ds.Tables.Add(table.Copy());
            StringWriter schema = new StringWriter(), xml = new StringWriter();
            ds.WriteXmlSchema(schema);
            ds.WriteXml(xml);
            return schema + "|" + xml;
        }

        static DataTable Table(string name, params string[] columns)
        {
            DataTable table = new DataTable(name);
            foreach (string column in columns)
                table.Columns.Add(column, column == "Timestamp" ? typeof(DateTime) : typeof(string));
            return table;
        }

        [Fact]
        public void DoorRowsAreGreenWhenClosedGrayWhenUnknownRedOtherwise()
        {
            // Expected colours per row: DPSStatus "0" is green whether Property1 is "0" or "NA",
            // but red when Property1 is "1"; DPSStatus "NA" is gray; DPSStatus "1" is red.
            DataTable doors = Table("Doors", "DoorName", "DoorID", "DPSStatus", "Property1");
            doors.Rows.Add("Closed locked", "1", "0", "0");
            doors.Rows.Add("Closed", "2", "0", "NA");
            doors.Rows.Add("Unknown", "3", "NA", "0");
            doors.Rows.Add("Open", "4", "1", "0");
            doors.Rows.Add("Closed unlocked", "5", "0", "1");
            // Every request gets the same door table back.
            using (Serve(r => Reply(doors)))
            using (Main main = new Main())
            {
                main.ConfigureStatusViewforDoors();
                main.PopulateStatusViewWithDoors();
                // The first five grid rows are compared, one per door in the order they were
                // added.
                Assert.Equal(new[] { Color.Green, Color.Green, Color.Gray, Color.Red, Color.Red },
                    Field<DataGridView>(main, "StatusView").Rows.Cast<DataGridViewRow>().Take(5).Select(r => r.DefaultCellStyle.ForeColor));
            }
        }

        [Fact]
        public void PurgeShowsTheServiceDaysAndOnlyATickedPurgeNeedsADay()
        {
            // Command 539 is answered "30" (the days) and 582 "02:30"; anything else gets an empty
            // reply.
            using (WireServer server = Serve(r => r.StartsWith("539") ? "30" : r.StartsWith("582") ? "02:30" : ""))
            using (PurgeIntervalForm form = new PurgeIntervalForm())
            {
                Click(form, "SystemOptionsForm_Load");
                TextBox days = Field<TextBox>(form, "_DaysText");
                Assert.Equal("30", days.Text);
                days.Text = "0";
                // With auto-purge still ticked, 0 days is refused with a single message, and no
                // 540 save request may reach the server.
                Assert.Contains("less than one day", Click(form, "OKButton_Click").Single());
                Assert.DoesNotContain(server.Requests, r => r.StartsWith("540"));
                // Unticked, the same 0 days is accepted without a message. The save sends "540|0",
                // and the 02:30 time goes back as "0230" without its colon.
                Field<CheckBox>(form, "_AutoPurgeEnabledCheckBox").Checked = false;
                Assert.Empty(Click(form, "OKButton_Click"));
                Assert.Contains("540|0", server.Requests);
                Assert.Contains("583|0230", server.Requests);
            }
        }

        [Fact]
        public void EmailActivityKeepsTheDaysPicked()
        {
            DataTable history = Table("History", "Timestamp", "Message", "Location", "DoorName", "AdminName", "UserName");
            // The rows bracket 5 to 7 March: 23:59 on the 4th and midnight on the 8th fall
            // outside, while midnight on the 5th and 23:59 on the 7th fall inside, so the whole
            // last day is kept.
            history.Rows.Add(new DateTime(2026, 3, 4, 23, 59, 0), "before");
            history.Rows.Add(new DateTime(2026, 3, 5, 0, 0, 0), "first");
            history.Rows.Add(new DateTime(2026, 3, 7, 23, 59, 0), "last");
            history.Rows.Add(new DateTime(2026, 3, 8, 0, 0, 0), "after");
            using (Serve(r => Reply(history)))
            using (Generator_CustomActivityReportEmail form = new Generator_CustomActivityReportEmail())
            {
                Field<DateTimePicker>(form, "DateTimePicker1").Value = new DateTime(2026, 3, 5);
                Field<DateTimePicker>(form, "DateTimePicker2").Value = new DateTime(2026, 3, 7);
                // BuildDataset is a non-public instance method, so it is reached by reflection.
                form.GetType().GetMethod("BuildDataset", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
                Assert.Equal(new[] { "first", "last" }, Field<DataSet>(form, "HistoryDataset").Tables["History"].Rows.Cast<DataRow>().Select(r => (string)r["Message"]));
            }
        }
    }
}
