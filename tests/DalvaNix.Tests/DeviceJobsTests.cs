using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using ControllerStandIn;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    // The service as mono-service starts it (OnStart: listener, command processor, device workers) on a
    // database made by the installer's script, with the controller stand-in for its devices.
    public sealed class DeviceService : IDisposable
    {
        /// <summary>
        /// Subclass exposing the service's protected OnStart/OnStop, so a test can start and stop
        /// it the way mono-service would.
        /// </summary>
        sealed class Service : TORRELIOServer.Main
        {
            public void Begin() { OnStart(null); }
            public void Finish() { OnStop(); }
        }

        readonly ReportDatabase database = new ReportDatabase();
        readonly Service service = new Service();
        public readonly ControllerHost Controllers = new ControllerHost();
        public readonly string Cs;

        public DeviceService()
        {
            // Create returns the connection string that every later query in the fixture and in
            // the tests uses.
            Cs = database.Create();
            string install = ReportDatabase.InstallerSource();
            // Runs each CREATE PROCEDURE or INSERT INTO statement that the installer passes as a
            // string literal to ExecuteNonQuery, in source order, so the schema's procedures and
            // seed rows match an installed database.
            foreach (Match m in Regex.Matches(install, "ExecuteNonQuery\\(\"((CREATE PROCEDURE|INSERT INTO) [^\"]+)\"\\)"))
                ReportTests.Execute(Cs, m.Groups[1].Value);
            // Finds installer inserts whose value is built by string concatenation
            // (VALUES('Name','" + …) and adds a DatabaseParameters row for each captured name,
            // stamped with the current time instead of the installer's value.
            foreach (Match m in Regex.Matches(install, "VALUES\\('(\\w+)','\" \\+"))
                ReportTests.Execute(Cs, "INSERT INTO DatabaseParameters (Parameter, Timestamp) VALUES (@p0, @p1)", m.Groups[1].Value, DateTime.Now);
            // The single admin cardholder; the test class reads its ID back by AdminLogin =
            // 'admin'.
            ReportTests.Execute(Cs, "INSERT INTO Cardholders (FirstName, LastName, AdminBoolean, AdminLogin) VALUES ('Default', 'Admin', 1, 'admin')");
            // Binding to port 0 lets the OS pick a free loopback port, which is then released and
            // handed to the service as its command port before it starts.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            TORRELIOServer.Global.CommandPort = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            TORRELIOServer.Global.ConnectionReadTimeout = 3000;
            // Starts last, after the database, seed rows, port and timeout are all in place, since
            // OnStart reads them.
            service.Begin();
        }

        public string Value(string sql, params object[] values)
        {
            DataTable table = new DataTable();
            using (SqlDataAdapter adapter = new SqlDataAdapter(sql, Cs))
            {
                for (int i = 0; i < values.Length; i++)
                    adapter.SelectCommand.Parameters.AddWithValue("@p" + i, values[i]);
                adapter.Fill(table);
            }
            // Gives the first column of the first row, trimmed, as text, or "" when there are no
            // rows. SQL NULL (e.g. MAX over no rows) also becomes "", a COUNT gives "0", and a bit
            // column gives "True"/"False".
            return table.Rows.Cast<DataRow>().Select(r => Convert.ToString(r[0]).Trim()).FirstOrDefault() ?? "";
        }

        // Is there a History row of the action whose message contains the text?
        public bool Logged(string text, int action = 0)
        {
            // The text is wrapped in % so it may appear anywhere in the message; action defaults
            // to 0.
            return Value("SELECT COUNT(*) FROM History WHERE ActionID = @p0 AND Message LIKE @p1", action, "%" + text + "%") != "0";
        }

        public void Dispose()
        {
            // Global's timers are static and outlive this service object, so each is stopped after
            // OnStop; ReconnectTimer is stopped again after the one-second pause, covering a
            // restart within it.
            service.Finish();
            foreach (System.Timers.Timer t in new[] { TORRELIOServer.Global.SixtySecond, TORRELIOServer.Global.SQLDBCommandProcessorTimer, TORRELIOServer.Global.ReconnectTimer })
                t?.Stop();
            Thread.Sleep(1000);
            TORRELIOServer.Global.ReconnectTimer?.Stop();
            // A fresh unsignalled event, so a signal left by this run is not seen by the next
            // fixture's service in the same process.
            TORRELIOServer.Global.MainQueueEvent = new AutoResetEvent(false);
            Controllers.Dispose();
            database.Dispose();
        }
    }

    // The client's device and door jobs through Main's menu handlers and the device forms, against the
    // running service and the controller stand-in.
    [Collection("Desktop")]
    public class DeviceJobsTests : IClassFixture<DeviceService>, IDisposable
    {
        /// <summary>
        /// Shared by every test in the class and disposed by it after all of them.
        /// </summary>
        readonly DeviceService f;
        /// <summary>
        /// xUnit builds a new instance per test, so each test gets its own Main, disposed in
        /// Dispose.
        /// </summary>
        readonly Main main = new Main();

        /// <summary>
        /// Asking for Desktop makes xUnit create the display fixture before this constructor and
        /// before Main's field initializer runs. These settings go to the client's Global, pointing
        /// it at the service's loopback command port.
        /// </summary>
        public DeviceJobsTests(Desktop desktop, DeviceService service)
        {
            f = service;
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = TORRELIOServer.Global.CommandPort;
            Global.EnableLegacy = true;
            // The ID of the admin row seeded in DeviceService.
            Global.AdminID = f.Value("SELECT ID FROM Cardholders WHERE AdminLogin = 'admin'");
            Global.AdminName = "Admin, Default";
        }

        readonly List<Added> added = new List<Added>();

        // Each test's devices are disabled and disconnected, so that nothing polls them afterwards.
        public void Dispose()
        {
            // An empty ID means no Devices row was found for it, so there is nothing to disable or
            // disconnect.
            foreach (Added d in added.Where(d => d.ID != ""))
            {
                ReportTests.Execute(f.Cs, "UPDATE Devices SET Enabled = 0 WHERE DeviceID = @p0", int.Parse(d.ID));
                new ServerCommunications().SendCommandToServer("103", d.ID, "", "", "HIGH");
            }
            // A worker frees its slot by number, and more than once as its socket's callbacks fail; so each
            // ends on "Z" while its controller still answers, before the next test's device may take the slot.
            foreach (Added d in added.Where(d => d.ID != ""))
                WaitFor(() => Array.IndexOf(TORRELIOServer.Global.ConnectionThreadTable, d.ID) < 0);
            Thread.Sleep(500);
            foreach (Added d in added)
                d.Controller.Stop();
            main.Dispose();
        }

        /// <summary>
        /// Polls every 100 ms until the condition holds, giving false instead of throwing on
        /// timeout so callers assert with their own message. The condition is checked at least
        /// once, even with zero seconds.
        /// </summary>
        static bool WaitFor(Func<bool> condition, int seconds = 15)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                if (DateTime.Now > end) return false;
                Thread.Sleep(100);
            }
            return true;
        }

        sealed class Added
        {
            public Controller Controller;
            public string ID;
            public List<string> Said;
        }

        /// <summary>
        /// Positions match the Add Device type list, so "8" selects index 3; a type not listed
        /// gives -1.
        /// </summary>
        static readonly string[] Types = { "150", "160", "100", "8", "110" };

        // System ▸ Add Device: the dialog filled for the type, Query Device, then Add (J/JX: no query).
        Added Add(string type, string password = "", bool query = true, string typed = null)
        {
            Added d = new Added { Controller = f.Controllers.Add(type, 0, password), Said = new List<string>() };
            added.Add(d);
            // fill drives the Add Device dialog from inside the outer Click; the Clicks nested in
            // it answer the windows that Query and Add open.
            List<string> said = Click(main, "MenuItem56_Click", fill: dialog =>
            {
                Field<ComboBox>(dialog, "_DeviceType").SelectedIndex = Array.IndexOf(Types, type);
                // Encryption is ticked only for a non-empty password, while typed may still put
                // text in the box. For ("160", "", "k3y") the box holds "k3y", the tick is off,
                // and Property4 is expected to stay "".
                Field<CheckBox>(dialog, "_UseEncrypted").Checked = password.Length > 0;
                Field<TextBox>(dialog, "EncryptionPassword").Text = typed ?? password;
                Field<TextBox>(dialog, "IPName").Text = "127.0.0.1";
                Field<TextBox>(dialog, "_Port").Text = d.Controller.Port.ToString();
                if (query)
                    d.Said.AddRange(Click(dialog, "QueryButton_Click"));
                d.Said.AddRange(Click(dialog, "OKButton_Click"));
            });
            // The outer Click's first entry is the Add Device dialog's own title, not a message
            // shown to the user.
            d.Said.AddRange(said.Skip(1));   // after the dialog itself, what the outer click answered
            // The newest device on the port: an earlier test's device may have had the same free port.
            d.ID = f.Value("SELECT MAX(d.DeviceID) FROM Devices d, Networks n WHERE n.NetworkID = d.NetworkID AND n.Port = @p0", d.Controller.Port.ToString());
            return d;
        }

        Added Connected(string type)
        {
            // Adds without a query, then waits until the service answers "TRUE" to command 133 for
            // the device.
            Added d = Add(type, "", false);
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "TRUE"), "connects");
            return d;
        }

        string Door(Added d, int number)
        {
            // DoorNumber is compared as text, so door 0 is sent as "0".
            return f.Value("SELECT DoorID FROM Doors WHERE DeviceID = @p0 AND DoorNumber = @p1", int.Parse(d.ID), number.ToString());
        }

        // A menu item of the tree (tag "Device/<id>" or "Door/<id>") or of the status grid (selected device or door).
        List<string> Menu(string where, string id, string handler, DialogResult answer = DialogResult.OK, Action<Form> fill = null)
        {
            // "tree" sets TreeTag, "grid" sets SelectedDeviceID, and anything else, such as
            // "door", sets SelectedDoorID.
            string field = where == "tree" ? "TreeTag" : where == "grid" ? "SelectedDeviceID" : "SelectedDoorID";
            typeof(Main).GetField(field, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(main, id);
            // Searches every device node and its door nodes for the tag; Single throws when no
            // node or more than one carries it.
            if (where == "tree")   // the node right-clicked, as ItemTree_MouseDown keeps it
                typeof(Main).GetField("TreeText", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(main,
                    Field<TreeView>(main, "_ItemTree").Nodes["Devices"].Nodes.Cast<TreeNode>().SelectMany(n => n.Nodes.Cast<TreeNode>().Concat(new[] { n })).Single(n => (string)n.Tag == id).Text);
            // Answers with answer unless fill is given for the program's own dialogs; message
            // boxes always take answer.
            return Click(main, handler, answer, null, fill);
        }

        bool Received(Added d, string command)
        {
            // Matches a whole received command, not a prefix.
            return WaitFor(() => d.Controller.ReceivedSoFar().Contains(command));
        }

        [Theory]
        [InlineData("150", "")]
        [InlineData("150", "k3y")]
        [InlineData("160", "")]
        [InlineData("160", "k3y")]
        [InlineData("160", "", "k3y")]   // typed, then encryption unticked
        [InlineData("100", "")]
        [InlineData("110", "")]
        [InlineData("8", "")]
        public void AddDeviceQueriesAddsAndConnectsItWithItsDoors(string type, string password, string typed = null)
        {
            // Type "110" is added without Query Device, as Add's comment says.
            Added d = Add(type, password, type != "110", typed);
            Assert.Equal(password, f.Value("SELECT Property4 FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID)).Trim());
            // The query asks every type for "F000", which only the MelvezaOne models know.
            Assert.Equal(type == "110" ? new string[0] : new[] { type.StartsWith("1") && type != "100" ? d.Controller.VersionLine : "ERROR" }, d.Said);
            TreeNode node = Field<TreeView>(main, "_ItemTree").Nodes["Devices"].Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "Device/" + d.ID);
            Assert.Equal(d.Controller.Doors.Length, node.Nodes.Count);
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "TRUE"));
            // The device name is the node text before " [", looked for under action 7; type "8"
            // passes without that row.
            Assert.True(f.Logged("Device added: " + node.Text.Substring(0, node.Text.IndexOf(" [")), 7) || type == "8");
        }

        [Theory]
        [InlineData("150", "tree", "MenuItem288_Click")]
        [InlineData("160", "grid", "MenuItem171_Click")]
        [InlineData("8", "tree", "MenuItem137_Click")]
        [InlineData("8", "grid", "MenuItem135_Click")]
        [InlineData("100", "tree", "DeviceMenuAsyncronousVersion_Click")]
        [InlineData("110", "grid", "StatusAsyncronousVersion_Click")]
        public void GetVersionLogsTheControllersVersion(string type, string where, string handler)
        {
            Added d = Connected(type);
            // The tree takes a "Device/<id>" tag, the grid the bare ID.
            Menu(where, where == "tree" ? "Device/" + d.ID : d.ID, handler);
            Assert.True(WaitFor(() => f.Logged(d.Controller.VersionLine)));
        }

        [Theory]
        [InlineData("tree", "MenuItem290_Click")]
        [InlineData("grid", "MenuItem284_Click")]
        public void GetTimeLogsTheControllersClock(string where, string handler)
        {
            Added d = Connected("160");
            Menu(where, where == "tree" ? "Device/" + d.ID : d.ID, handler);
            Assert.True(Received(d, "F870"));
            Assert.True(WaitFor(() => f.Logged("Clock is set to " + DateTime.Today.ToLongDateString(), 437)));
        }

        [Fact]
        public void SetClockSendsThePickedTimeToEachModel()
        {
            Added one = Connected("150"), t8 = Connected("8");
            // Counted before the clicks, so confirmation rows left by earlier tests cannot satisfy
            // the final check.
            const string confirmations = "SELECT COUNT(*) FROM History WHERE LogType = 'POST' AND Message = 'OK'";
            string before = f.Value(confirmations);
            // Each fill just presses OK, sending the time the dialog starts with.
            Menu("tree", "Device/" + one.ID, "MenuItem291_Click", fill: dialog => Click(dialog, "OKButton_Click"));
            Menu("grid", t8.ID, "MenuItem158_Click_1", fill: dialog => Click(dialog, "OKButton_Click"));
            // The 150 gets F875 followed by the date as ddMMyyyy, the 8 a "+" followed by yyMMdd.
            Assert.True(WaitFor(() => one.Controller.ReceivedSoFar().Any(c => c.StartsWith("F875" + DateTime.Now.ToString("ddMMyyyy")))));
            Assert.True(WaitFor(() => f.Logged("Clock set by operator")));
            Assert.True(WaitFor(() => t8.Controller.ReceivedSoFar().Any(c => c.StartsWith("+" + DateTime.Now.ToString("yyMMdd")))));
            Assert.True(WaitFor(() => f.Value(confirmations) != before), "the 8000 confirms its clock");
        }

        [Fact]
        public void SendCommandPassesTheTypedCommandAndLogsTheReply()
        {
            Added one = Connected("150"), j = Connected("110");
            Menu("tree", "Device/" + one.ID, "MenuItem299_Click", fill: dialog => { Field<TextBox>(dialog, "_CommandText").Text = "F000"; Click(dialog, "SendButton_Click"); Click(dialog, "CancelButton_Click"); });
            Assert.True(WaitFor(() => one.Controller.ReceivedSoFar().Count(c => c == "F000") >= 2));
            Menu("grid", j.ID, "MenuItem252_Click", fill: dialog => { Field<TextBox>(dialog, "_CommandText").Text = "V"; Click(dialog, "SendButton_Click"); Click(dialog, "CancelButton_Click"); });
            Assert.True(WaitFor(() => f.Logged(j.Controller.VersionLine)));
        }

        [Theory]
        [InlineData("150", "tree", "DeviceMenu9000_Popup", "MenuItem306_Click")]
        [InlineData("100", "grid", "StatusPopupAsyncronous_Popup", "Enabled2_Click")]
        [InlineData("8", "grid", "StatusPopupSyncronous_Popup", "Enabled3_Click")]
        public void EnabledOffDisconnectsAndOnReconnects(string type, string where, string popup, string handler)
        {
            Added d = Connected(type);
            string id = where == "tree" ? "Device/" + d.ID : d.ID;
            // The popup handler runs before each toggle, as opening the menu would.
            Menu(where, id, popup);
            // Yes answers the confirmation, and the same handler switches the device off here and
            // back on below.
            Menu(where, id, handler, DialogResult.Yes);
            Assert.Equal("False", f.Value("SELECT Enabled FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID)));
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "FALSE" && d.Controller.ConnectionCount == 0));
            Menu(where, id, popup);
            Menu(where, id, handler, DialogResult.Yes);
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "TRUE"));
        }

        [Theory]
        [InlineData("tree", "MenuItem308_Click")]
        [InlineData("grid", "MenuItem296_Click")]
        public void SyncSendsTheListsToTheController(string where, string handler)
        {
            Added d = Connected("160");
            Menu(where, where == "tree" ? "Device/" + d.ID : d.ID, handler);
            // Sync gets 30 seconds, twice WaitFor's default.
            Assert.True(WaitFor(() => d.Controller.ReceivedSoFar().Contains("F200"), 30));
        }

        [Theory]
        [InlineData("150", "tree", "DevicePropertiesHighpowerOne_Click")]
        [InlineData("8", "grid", "MenuItem234_Click")]
        [InlineData("110", "tree", "AsyncronousDeviceMenuProperties_Click")]
        public void PropertiesRenameTheDeviceAndKeepItsPort(string type, string where, string handler)
        {
            Added d = Add(type, "", false);
            string port = d.Controller.Port.ToString();
            Menu(where, where == "tree" ? "Device/" + d.ID : d.ID, handler, fill: dialog =>
            {
                Assert.Equal("127.0.0.1", Field<TextBox>(dialog, "IPName").Text);
                Field<TextBox>(dialog, "DeviceName").Text = "Lobby " + port;
                Click(dialog, "OKButton_Click");
            });
            Assert.Equal("Lobby " + port, f.Value("SELECT DeviceName FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID)));
            // The port is read through the device's NetworkID, so it must survive the rename
            // unchanged.
            Assert.Equal(port, f.Value("SELECT Port FROM Networks WHERE NetworkID = @p0", f.Value("SELECT NetworkID FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID))));
        }

        [Theory]
        [InlineData("160", "tree", "MenuItem302_Click")]
        [InlineData("8", "grid", "MenuItem139_Click")]
        [InlineData("100", "tree", "DeleteDeviceAsyncronous_Click")]
        [InlineData("110", "grid", "StatusPopupAsynchronous_Click")]
        public void DeleteDeviceRemovesItWithItsNetworkAndDoorsAndDisconnects(string type, string where, string handler)
        {
            Added d = Connected(type);
            // Read before the delete, since the Devices row that holds it is about to go.
            string network = f.Value("SELECT NetworkID FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID));
            Menu(where, where == "tree" ? "Device/" + d.ID : d.ID, handler, DialogResult.Yes);
            Assert.Equal("0", f.Value("SELECT COUNT(*) FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID)));
            Assert.Equal("0", f.Value("SELECT COUNT(*) FROM Networks WHERE NetworkID = @p0", network));
            Assert.Equal("0", f.Value("SELECT COUNT(*) FROM Doors WHERE DeviceID = @p0", int.Parse(d.ID)));
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "FALSE"));
            Assert.True(WaitFor(() => d.Controller.ConnectionCount == 0), "connection closed");
        }

        [Theory]
        [InlineData("150", "tree", "MenuItem124_Click")]
        [InlineData("100", "door", "MenuItem3_Click_1")]
        public void DoorPropertiesRenameTheDoorAndSetItsDelay(string type, string where, string handler)
        {
            Added d = Add(type, "", false);
            string door = Door(d, 0);
            Menu(where, where == "tree" ? "Door/" + door : door, handler, fill: dialog =>
            {
                Field<TextBox>(dialog, "DoorNametxt").Text = "Front " + door;
                Field<TextBox>(dialog, "_DelayTime").Text = "7";
                Click(dialog, "OKButton_Click");
            });
            Assert.Equal("Front " + door, f.Value("SELECT DoorName FROM Doors WHERE DoorID = @p0", int.Parse(door)));
            Assert.Equal("7", f.Value("SELECT UnlockDelay FROM Doors WHERE DoorID = @p0", int.Parse(door)));
        }

        // Forced ▸ Lock-Down from the tree, Passage from the door grid, Normal from the tree again, with each
        // type's own command.
        [Theory]
        [InlineData("150", "F121", "F131", "F111")]
        [InlineData("100", "F12", "F13", "F11")]
        [InlineData("8", "L1", "L2", "L0")]
        [InlineData("110", "*", "!00", "*")]
        public void ForcedModesSetTheDoor(string type, string lockDown, string passage, string normal)
        {
            Added d = Connected(type);
            // Types 150 and 8 use door 1, the others door 0.
            int n = type == "150" || type == "8" ? 1 : 0;
            string door = Door(d, n);
            Menu("tree", "Door/" + door, "menuItem144_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[n].Mode == DoorMode.LockDown) && Received(d, lockDown));
            Menu("door", door, "MenuItem273_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[n].Mode == DoorMode.Passage) && Received(d, passage));
            Menu("tree", "Door/" + door, "MenuItem147_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[n].Mode == DoorMode.Normal) && Received(d, normal));
        }

        [Theory]
        [InlineData("150", "F4811", "F4801")]
        [InlineData("8", "X0651", "X0650")]
        public void FirstPersonInTurnsOnAndOff(string type, string on, string off)
        {
            Added d = Connected(type);
            string door = Door(d, 1);
            Menu("tree", "Door/" + door, "FirstPersonInEnabled_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[1].FirstPersonIn) && Received(d, on));
            // Off and back on again go through the door grid's menu items.
            Menu("door", door, "MenuItem278_Click");
            Assert.True(WaitFor(() => !d.Controller.Doors[1].FirstPersonIn) && Received(d, off));
            Menu("door", door, "MenuItem279_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[1].FirstPersonIn));
        }

        [Theory]
        [InlineData("150", "tree", "F010002")]
        [InlineData("160", "door", "F010002")]
        [InlineData("100", "tree", "F0102\u0003UNLOCKEDBYADMIN")]
        [InlineData("8", "door", "!02")]
        [InlineData("110", "tree", "!02")]
        public void GrantAccessOpensTheDoorAndShowsItInTheGrid(string type, string where, string command)
        {
            Added d = Connected(type);
            string door = Door(d, 0);
            // An unlock delay of 2 is set before access is granted.
            ReportTests.Execute(f.Cs, "UPDATE Doors SET UnlockDelay = '2' WHERE DoorID = @p0", int.Parse(door));
            Menu(where, where == "tree" ? "Door/" + door : door, where == "tree" ? "GrantAccess_Click" : "MenuItem281_Click");
            Assert.True(WaitFor(() => d.Controller.Doors[0].Unlocked));
            // A prefix match; the failure message lists all commands received so far.
            Assert.True(d.Controller.ReceivedSoFar().Any(c => c.StartsWith(command)), string.Join(",", d.Controller.ReceivedSoFar()));
            if (type == "150")
            {
                // Only for the 150: waits for Property1 to read "1", then rebuilds the door grid
                // from the database and looks for "nlocked" in the door's row, which matches
                // "Unlocked" and "unlocked" alike.
                Assert.True(WaitFor(() => f.Value("SELECT Property1 FROM Doors WHERE DoorID = @p0", int.Parse(door)) == "1"));
                main.ConfigureStatusViewforDoors();
                main.PopulateStatusViewWithDoors();
                DataGridViewRow row = Field<DataGridView>(main, "StatusView").Rows.Cast<DataGridViewRow>().Single(r => (string)r.Tag == door);
                Assert.Contains("nlocked", string.Join(" ", row.Cells.Cast<DataGridViewCell>().Select(c => c.Value)));
            }
        }

        [Fact]
        public void GlobalModesReachEveryDoorOfEveryType()
        {
            // One device of each type but 150, all connected before any global command.
            Added[] devices = { Connected("160"), Connected("100"), Connected("110"), Connected("8") };
            string[] handlers = { "MenuItem212_Click", "MenuItem213_Click", "MenuItem215_Click" };
            DoorMode[] modes = { DoorMode.LockDown, DoorMode.Passage, DoorMode.Normal };
            for (int m = 0; m < 3; m++)
            {
                Click(main, handlers[m], DialogResult.Yes);
                foreach (Added d in devices)
                    Assert.True(WaitFor(() => d.Controller.Doors.All(door => door.Mode == modes[m])), handlers[m] + " type " + d.Controller.Type);
            }
        }

        [Fact]
        public void SyncAllAndFullSyncReachEveryMelvezaOne()
        {
            Added a = Connected("150"), b = Connected("160");
            Click(main, "MenuItem175_Click", DialogResult.Yes);
            Assert.True(WaitFor(() => a.Controller.ReceivedSoFar().Contains("F200") && b.Controller.ReceivedSoFar().Contains("F200"), 30));
            // F200 count after Sync All, so the toolbar sync must push it higher.
            int swaps = a.Controller.ReceivedSoFar().Count(c => c == "F200");
            ToolBar bar = Field<ToolBar>(main, "_MainToolBar");
            // The toolbar handler picks its job from the button, so the event args carry the
            // button tagged "sync".
            Click(main, "ToolBar1_ButtonClick", DialogResult.Yes, new ToolBarButtonClickEventArgs(bar.Buttons.Cast<ToolBarButton>().Single(t => (string)t.Tag == "sync")));
            Assert.True(WaitFor(() => a.Controller.ReceivedSoFar().Count(c => c == "F200") > swaps, 30));
            // After both syncs the client status row must read "Ready.".
            Assert.Equal("Ready.", f.Value("SELECT Value FROM DatabaseParameters WHERE Parameter = 'ClientStatus'"));
        }

        // Device search: a serial server's reply (its MAC in bytes 24 to 29) is listed with the MAC in order.
        [Fact]
        public void DeviceSearchListsASerialServersReplyWithItsMac()
        {
            using (TCPIPSearch search = new TCPIPSearch())
            {
                // Reading Handle creates the form's window before the listener starts.
                _ = search.Handle;
                typeof(TCPIPSearch).GetMethod("LantronixListener", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(search, null);
                // Thirty bytes, all zero but the six copied to offsets 24 to 29, sent from a
                // loopback socket to UDP port 30718.
                byte[] reply = new byte[30];
                new byte[] { 0x00, 0x20, 0x4A, 0x01, 0x02, 0x03 }.CopyTo(reply, 24);
                using (UdpClient device = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
                    device.Send(reply, reply.Length, new IPEndPoint(IPAddress.Loopback, 30718));
                ListView found = Field<ListView>(search, "FoundDevices");
                // DoEvents inside the poll lets the form's queued work run, so the reply can reach
                // the list.
                Assert.True(WaitFor(() => { Application.DoEvents(); return found.Items.Count > 0; }));
                // Closes the form's listening socket before the form is disposed.
                Field<UdpClient>(search, "u_LX").Dispose();
                Assert.Equal("00-20-4A-01-02-03", found.Items[0].SubItems[1].Text);
            }
        }

        [Fact]
        public void CheckServerVersionLogsIt()
        {
            Click(main, "MenuItem130_Click");
            // The expected text carries the server assembly's own version, logged under action
            // 321.
            Assert.True(f.Logged("TORRELIO Server V" + typeof(TORRELIOServer.Main).Assembly.GetName().Version, 321));
        }

        // Add Device refuses a blank address, a blank port and a blank password with encryption on.
        [Theory]
        [InlineData("", "3000", false, "", "address blank")]
        [InlineData("127.0.0.1", "", false, "", "port number blank")]
        [InlineData("127.0.0.1", "3001", true, "", "password blank")]
        public void AddDeviceRefusesBlankFields(string address, string port, bool encrypted, string password, string said)
        {
            // The device count before the attempt must equal the count after it.
            string count = f.Value("SELECT COUNT(*) FROM Devices");
            using (AddDevice form = new AddDevice())
            {
                form.Show();
                Field<CheckBox>(form, "_UseEncrypted").Checked = encrypted;
                Field<TextBox>(form, "IPName").Text = address;
                Field<TextBox>(form, "_Port").Text = port;
                Field<TextBox>(form, "EncryptionPassword").Text = password;
                // Exactly one message box is expected, and its text must contain the reason; the
                // form stays open afterwards.
                Assert.Contains(said, Click(form, "OKButton_Click").Single());
                Assert.True(form.Visible);
            }
            Assert.Equal(count, f.Value("SELECT COUNT(*) FROM Devices"));
        }

        [Fact]
        public void EditPropertiesRefusesABlankPasswordWithEncryptionOn()
        {
            Added d = Add("160", "k3y", false);
            Menu("tree", "Device/" + d.ID, "DevicePropertiesHighpowerOne_Click", fill: dialog =>
            {
                Assert.Equal("k3y", Field<TextBox>(dialog, "EncryptionPassword").Text);
                Field<TextBox>(dialog, "EncryptionPassword").Text = "";
                // The refusal comes from a Click nested in fill; cancelling then closes the dialog
                // without saving.
                Assert.Contains("password blank", Click(dialog, "OKButton_Click").Single());
                dialog.DialogResult = DialogResult.Cancel;
            });
            // The stored password is unchanged by the refused edit.
            Assert.Equal("k3y", f.Value("SELECT Property4 FROM Devices WHERE DeviceID = @p0", int.Parse(d.ID)));
        }

        [Fact]
        public void PortAcceptsDigitsAndBackspaceOnly()
        {
            // Handled true means the key is refused: '5' and backspace pass, 'a' and ':' are
            // refused.
            using (AddDevice form = new AddDevice())
                Assert.Equal(new[] { false, false, true, true }, new[] { '5', '\b', 'a', ':' }.Select(c =>
                {
                    KeyPressEventArgs e = new KeyPressEventArgs(c);
                    form.GetType().GetMethod("Port_KeyPress", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(form, new object[] { null, e });
                    return e.Handled;
                }));
        }
    }
}
