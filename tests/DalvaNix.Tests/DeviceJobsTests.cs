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
            Cs = database.Create();
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "TORRELIO.sln")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            string install = File.ReadAllText(Path.Combine(root, "004_TelviVan", "src", "TelviVan", "SQL_Operations.cs"));
            foreach (Match m in Regex.Matches(install, "ExecuteNonQuery\\(\"((CREATE PROCEDURE|INSERT INTO) [^\"]+)\"\\)"))
                ReportTests.Execute(Cs, m.Groups[1].Value);
            foreach (Match m in Regex.Matches(install, "VALUES\\('(\\w+)','\" \\+"))
                ReportTests.Execute(Cs, "INSERT INTO DatabaseParameters (Parameter, Timestamp) VALUES (@p0, @p1)", m.Groups[1].Value, DateTime.Now);
            ReportTests.Execute(Cs, "INSERT INTO Cardholders (FirstName, LastName, AdminBoolean, AdminLogin) VALUES ('Default', 'Admin', 1, 'admin')");
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            TORRELIOServer.Global.CommandPort = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            TORRELIOServer.Global.ConnectionReadTimeout = 3000;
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
            return table.Rows.Cast<DataRow>().Select(r => Convert.ToString(r[0]).Trim()).FirstOrDefault() ?? "";
        }

        // Is there a History row of the action whose message contains the text?
        public bool Logged(string text, int action = 0)
        {
            return Value("SELECT COUNT(*) FROM History WHERE ActionID = @p0 AND Message LIKE @p1", action, "%" + text + "%") != "0";
        }

        public void Dispose()
        {
            service.Finish();
            foreach (System.Timers.Timer t in new[] { TORRELIOServer.Global.SixtySecond, TORRELIOServer.Global.SQLDBCommandProcessorTimer, TORRELIOServer.Global.ReconnectTimer })
                t?.Stop();
            Thread.Sleep(1000);
            TORRELIOServer.Global.ReconnectTimer?.Stop();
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
        readonly DeviceService f;
        readonly Main main = new Main();

        public DeviceJobsTests(Desktop desktop, DeviceService service)
        {
            f = service;
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = TORRELIOServer.Global.CommandPort;
            Global.EnableLegacy = true;
            Global.AdminID = f.Value("SELECT ID FROM Cardholders WHERE AdminLogin = 'admin'");
            Global.AdminName = "Admin, Default";
        }

        public void Dispose()
        {
            main.Dispose();
        }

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

        // System ▸ Add Device: the dialog filled for the type, Query Device, then Add.
        Added Add(string type, string password = "")
        {
            Added d = new Added { Controller = f.Controllers.Add(type, 0, password) };
            Click(main, "MenuItem56_Click", fill: dialog =>
            {
                Field<ComboBox>(dialog, "_DeviceType").SelectedIndex = Array.IndexOf(new[] { "150", "160", "100", "8", "110" }, type);
                Field<CheckBox>(dialog, "_UseEncrypted").Checked = password.Length > 0;
                Field<TextBox>(dialog, "EncryptionPassword").Text = password;
                Field<TextBox>(dialog, "IPName").Text = "127.0.0.1";
                Field<TextBox>(dialog, "_Port").Text = d.Controller.Port.ToString();
                d.Said = Click(dialog, "QueryButton_Click");
                d.Said.AddRange(Click(dialog, "OKButton_Click"));
            });
            d.ID = f.Value("SELECT DeviceID FROM Devices d, Networks n WHERE n.NetworkID = d.NetworkID AND n.Port = @p0", d.Controller.Port.ToString());
            return d;
        }

        [Theory]
        [InlineData("150", "")]
        [InlineData("150", "k3y")]
        [InlineData("160", "")]
        [InlineData("160", "k3y")]
        [InlineData("100", "")]
        [InlineData("110", "")]
        [InlineData("8", "")]
        public void AddDeviceQueriesAddsAndConnectsItWithItsDoors(string type, string password)
        {
            Added d = Add(type, password);
            Assert.Equal(new[] { d.Controller.VersionLine }, d.Said);
            TreeNode node = Field<TreeView>(main, "_ItemTree").Nodes["Devices"].Nodes.Cast<TreeNode>().Single(n => (string)n.Tag == "Device/" + d.ID);
            Assert.Equal(d.Controller.Doors.Length, node.Nodes.Count);
            Assert.True(WaitFor(() => new ServerCommunications().SendCommandToServer("133", d.ID) == "TRUE"));
        }
    }
}
