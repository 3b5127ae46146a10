/*
 * Covers the client's start-up path: login against a scripted WireServer, the settings file
 * through ParameterHandler, and the raw command channel of ServerCommunications. Server maps the
 * command code of each request to a canned reply, accepting only admin/password and reporting a
 * chosen version for 124. LogIn saves the server's port into the settings, reloads them into
 * Global and clicks the login button. The constructor and Dispose both delete the settings file,
 * so each test starts from defaults.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Windows.Forms;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    /// <summary>
    /// The shared collection makes xUnit run these tests one at a time with the other Desktop
    /// tests, which matters because all of them write static Global fields and the same settings
    /// file.
    /// </summary>
    [Collection("Desktop")]
    public class StartTests : IDisposable
    {
        static readonly string Settings = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings", "ClientParameters.txt");

        public StartTests(Desktop desktop)
        {
            // Deleting before the test, too, keeps a file left by an earlier run from changing the
            // defaults.
            File.Delete(Settings);
        }

        public void Dispose()
        {
            File.Delete(Settings);
        }

        // The client's version as LogIn reads it (Application.ProductVersion of the client's assembly).
        static readonly string Client = typeof(LogIn).Assembly.GetName().Version.ToString();

        // The server that LogIn talks to: admin/password is right, the version is the given one.
        static string Server(string request, string version)
        {
            // Only the code before the first "|" is switched on. For example, "500|admin|password"
            // gives "True" and "500|admin|wrong" gives "False", from bool.ToString.
            switch (request.Split('|')[0])
            {
                case "500": return (request == "500|admin|password").ToString();
                case "501": return "1";
                case "502": return "Ada";
                case "503": return "Admin";
                case "124": return "HOST:" + version;
                // Other commands, including the 504 log entry, get an empty reply.
                default: return "";
            }
        }

        static List<string> LogIn(WireServer server, string password)
        {
            // The port is saved before LoadDefaultValues so the load copies it into
            // Global.CommandPort.
            ParameterHandler.SaveParameter("CommandPort", server.Port.ToString());
            ParameterHandler.LoadDefaultValues();
            using (LogIn form = new LogIn())
            {
                Field<TextBox>(form, "AdminNameText").Text = "admin";
                Field<TextBox>(form, "Password").Text = password;
                form.ServerLocationText.Text = "127.0.0.1";
                return Click(form, "LoginMain_Click");
            }
        }

        [Fact]
        public void CancelledLoginEndsTheStartWithoutAskingTheServer()
        {
            using (WireServer server = new WireServer(r => ""))
            using (Main main = new Main())
            {
                ParameterHandler.SaveParameter("CommandPort", server.Port.ToString());
                // The modal login window is answered with Cancel; its text is the only one shown
                // and contains "Login".
                Assert.Contains("Login", Click(main, "Main_Load", DialogResult.Cancel).Single());
                Assert.False(Global.LoginValid);
                Assert.Empty(server.Requests);
            }
        }

        [Fact]
        public void TitleShowsWhereNoAddressesCanBeListed()
        {
            using (Main main = new Main())
            {
                main.PostMainTitleInfo();
                // The empty text between the two " - " separators stands where an address list
                // would go.
                Assert.Equal("Melveza Management System (TORRELIO) Client - Version " + Application.ProductVersion + " -  - " + Environment.MachineName, main.Text);
            }
        }

        [Fact]
        public void SendsCommandAndFieldsToServerNamedAtCallTime()
        {
            ServerCommunications s = new ServerCommunications();
            // The echo reply adds non-ASCII text and the request carries "Tür", so characters
            // outside ASCII must survive both directions.
            using (WireServer server = new WireServer(r => "Grüße " + r))
            {
                // s was built before the location and port were set, so these values have to be
                // read at send time.
                Global.ServerLocation = "LOCALHOST";
                Global.CommandPort = server.Port;
                // The fields are joined with "|" after the command. The two trailing empty
                // arguments add nothing, so the request ends at "Tür".
                Assert.Equal("Grüße 104|7|F01|POST|HIGH|201|Tür", s.SendCommandToServer("104", "7", "F01", "POST", "HIGH", "201", "Tür", "", ""));
                Assert.Equal("Grüße 506|SELECT 1|T", s.SendCommandToServer("506", "SELECT 1|T"));
            }
        }

        [Fact]
        public void ThrowsWhenServerIsNotRunning()
        {
            int port;
            // The server is disposed at once, leaving a known port with nothing listening on it.
            using (WireServer server = new WireServer(r => ""))
                port = server.Port;
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = port;
            // ThrowsAny also accepts types derived from SocketException.
            Assert.ThrowsAny<SocketException>(() => new ServerCommunications().SendCommandToServer("124"));
        }

        [Fact]
        public void SettingsAreSavedAndLoadedWithDefaults()
        {
            // The settings file was deleted in the constructor, so these are the built-in
            // defaults.
            ParameterHandler.LoadDefaultValues();
            Assert.Equal("LOCALHOST", Global.ServerLocation);
            Assert.Equal(7700, Global.CommandPort);
            Global.ServerLocation = "SERVER2";
            Global.ShowCardsInAdminTree = true;
            Global.LastLogin = "operator";
            ParameterHandler.SaveCurrentValues();
            // Different values are set here so the assertions below can only pass if the load
            // restores the saved ones.
            Global.ServerLocation = "";
            Global.ShowCardsInAdminTree = false;
            Global.LastLogin = "admin";
            ParameterHandler.LoadDefaultValues();
            Assert.Equal("SERVER2", Global.ServerLocation);
            Assert.True(Global.ShowCardsInAdminTree);
            Assert.Equal("operator", Global.LastLogin);
            // A parameter never saved raises KeyNotFoundException instead of giving a default.
            Assert.Throws<KeyNotFoundException>(() => ParameterHandler.LoadParameter("AddCardDigitLength"));
        }

        [Fact]
        public void DatabaseConnectionDialogKeepsTheTypedServerName()
        {
            using (DatabaseConnectionForm form = new DatabaseConnectionForm())
            {
                Field<TextBox>(form, "txtServerName").Text = "SERVER3";
                Click(form, "OKButton_Click");
            }
            // Clearing the global proves the name comes back from the saved file, not from memory.
            Global.ServerLocation = "";
            ParameterHandler.LoadDefaultValues();
            Assert.Equal("SERVER3", Global.ServerLocation);
        }

        [Fact]
        public void AdminLogsInAndIsLogged()
        {
            using (WireServer server = new WireServer(r => Server(r, Client)))
            {
                Assert.Empty(LogIn(server, "password"));
                Assert.True(Global.LoginValid);
                // The name is the 503 reply, a comma, then the 502 reply.
                Assert.Equal("Admin, Ada", Global.AdminName);
                // After a good login the client sends a 504 log message with this prefix.
                Assert.Contains(server.Requests, r => r.StartsWith("504|Client logged in. |MESSAGE|1000|"));
            }
        }

        [Fact]
        public void WrongPasswordStaysInTheBox()
        {
            using (WireServer server = new WireServer(r => Server(r, Client)))
            {
                Assert.Empty(LogIn(server, "wrong"));
                Assert.False(Global.LoginValid);
                // A wrong password shows no message and sends the 500 request only.
                Assert.Equal(new[] { "500|admin|wrong" }, server.Requests);
            }
        }

        [Fact]
        public void IncompatibleServerVersionDoesNotLogIn()
        {
            using (WireServer server = new WireServer(r => Server(r, "99.99.0.0")))
            {
                // A mismatched version shows a single "not compatible" message, and no 504 log
                // entry is sent.
                Assert.Contains("not compatible", LogIn(server, "password").Single());
                Assert.False(Global.LoginValid);
                Assert.DoesNotContain(server.Requests, r => r.StartsWith("504|"));
            }
        }
    }
}
