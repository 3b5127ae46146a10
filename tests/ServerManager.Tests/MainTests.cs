using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Server_Manager;
using Xunit;
using static ServerManager.Tests.Desktop;

namespace ServerManager.Tests
{
    [Collection("Desktop")]
    public class MainTests
    {
        readonly Desktop desktop;

        public MainTests(Desktop desktop)
        {
            this.desktop = desktop;
        }

        // The form as a user fills it in: the stand-in's server, SQL authentication, sa.
        Main Form(string database, string password = SaPassword)
        {
            Main form = new Main();
            // "host,port" is SQL Server's form for naming an explicit TCP port.
            Field<TextBox>(form, "ServerName").Text = "127.0.0.1," + desktop.Sql.Port;
            Field<RadioButton>(form, "SQLServerAuthentication").Checked = true;
            Field<TextBox>(form, "Login").Text = "sa";
            Field<TextBox>(form, "Password").Text = password;
            Field<TextBox>(form, "DatabaseName").Text = database;
            return form;
        }

        static string Saved()
        {
            // Under the fixture this key lives in the private Mono registry folder, not a system
            // registry.
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\HMSSERVER"))
                return (string)key.GetValue("ConnectionString");
        }

        [Fact]
        public void ConnectionStringIsSavedAndReadBackOnRestart()
        {
            using (Main form = Form("Melveza"))
                Assert.Contains("has been saved", Click(form, "SaveConnectionStringToReg_Click").Single());
            // A new Main fills its fields from the saved registry value, so these checks show the
            // save round-trips.
            using (Main form = new Main())
            {
                Assert.Equal("127.0.0.1," + desktop.Sql.Port, Field<TextBox>(form, "ServerName").Text);
                Assert.True(Field<RadioButton>(form, "SQLServerAuthentication").Checked);
                Assert.Equal(SaPassword, Field<TextBox>(form, "Password").Text);
                Assert.Equal("Melveza", Field<TextBox>(form, "DatabaseName").Text);
            }
        }

        [Fact]
        public void WindowsAuthenticationStringKeepsServerAndLeavesCatalogOutWhenAsked()
        {
            using (Main form = Form("Melveza"))
            {
                Field<RadioButton>(form, "WindowsAuthentication").Checked = true;
                Field<TextBox>(form, "ServerName").Text = @".\TORRELIO";
                // With Windows authentication the string carries no user or password, and with
                // false as the second argument no Initial Catalog, even though DatabaseName is
                // "Melveza".
                Assert.Equal(@"Integrated Security=True;Data Source=.\TORRELIO;Encrypt=False;", form.GenerateConnectionString(false, false));
                Click(form, "SaveConnectionStringToReg_Click");
            }
            using (Main form = new Main())
            {
                Assert.Equal(@".\TORRELIO", Field<TextBox>(form, "ServerName").Text);
                Assert.True(Field<RadioButton>(form, "WindowsAuthentication").Checked);
            }
        }

        [Fact]
        public void EditConnectionStringSavesWhatMainReads()
        {
            using (EditConnectionString edit = new EditConnectionString())
            {
                // This string uses "Server" and "User Id" instead of the keys Main generates, yet
                // Main still finds the catalog "Edited".
                Field<TextBox>(edit, "ConnectionString").Text = "Integrated Security=False;Server=.\\X;User Id=sa;Password=p;Initial Catalog=Edited;Encrypt=False;";
                Click(edit, "SaveButton_Click");
            }
            using (Main form = new Main())
                Assert.Equal("Edited", Field<TextBox>(form, "DatabaseName").Text);
        }

        [Fact]
        public void TestConnectionShowsVersionAndWrongPasswordFails()
        {
            using (Main form = Form("Melveza"))
                Assert.Contains("SQL Server Version:", Click(form, "TestConnection_Click").Single());
            using (Main form = Form("Melveza", "wrong"))
                Assert.Contains("could not be made", Click(form, "TestConnection_Click").Single());
        }

        [Fact]
        public void CreateDatabaseOnceWithDefaultsAdminAndRegistry()
        {
            using (Main form = Form("SmCreate"))
            {
                CultureInfo culture = CultureInfo.CurrentCulture;
                CultureInfo.CurrentCulture = new CultureInfo("de-DE"); // the default rows must not depend on it
                try
                {
                    Assert.StartsWith("Database creation complete", Click(form, "CreateDatabase_Click").Single());
                }
                finally
                {
                    // Restoring in finally keeps the German culture from leaking into later tests
                    // if the assertion throws.
                    CultureInfo.CurrentCulture = culture;
                }
                Assert.Equal(form.GenerateConnectionString(false, true), Saved());
                // The new database holds a Version parameter of "6.2.0" and an admin row whose
                // stored password matches "password".
                Assert.Equal("6.2.0", ((string)desktop.Scalar("SmCreate", "SELECT Value FROM DatabaseParameters WHERE Parameter = 'Version'")).Trim());
                Assert.True(new TORRELIOServer.Cryptography().ComparePasswords((byte[])desktop.Scalar("SmCreate", "SELECT AdminPassword FROM Cardholders WHERE AdminLogin = 'admin'"), "password"));
                // A second create on the same name is refused.
                Assert.Contains("already on the server", Click(form, "CreateDatabase_Click").Single());
            }
        }

        [Fact]
        public void DeleteDatabaseAfterConfirmation()
        {
            using (Main form = Form("SmDelete"))
            {
                Click(form, "CreateDatabase_Click");
                // The confirmation is answered Yes. The result message comes after it, so the last
                // text is checked.
                Assert.Equal("Database has been deleted.", Click(form, "DeleteDatabase_Click", DialogResult.Yes).Last());
                Assert.Contains("not on the server", Click(form, "DeleteDatabase_Click").Single());
            }
        }

        [Fact]
        public void AddDefaultAdminLeavesOneAdminWithDefaultPassword()
        {
            using (Main form = Form("SmAdmin"))
            {
                Click(form, "CreateDatabase_Click");
                // Creating the database already added an admin, yet the count stays 1 after this,
                // so adding does not duplicate the record.
                Assert.Equal("Default Admin record added to database.", Click(form, "MenuItemAddAdminToDatabase_Click_1").Single());
                Assert.Equal(1, System.Convert.ToInt32(desktop.Scalar("SmAdmin", "SELECT COUNT(*) FROM Cardholders")));
                Assert.True(new TORRELIOServer.Cryptography().ComparePasswords((byte[])desktop.Scalar("SmAdmin", "SELECT AdminPassword FROM Cardholders WHERE AdminLogin = 'admin'"), "password"));
            }
            // A database that was never created gets the "not on the server" message.
            using (Main form = Form("SmNoSuchDatabase"))
                Assert.Contains("not on the server", Click(form, "MenuItemAddAdminToDatabase_Click_1").Single());
        }

        [Fact]
        public void ServerStatusReportsAStoppedService()
        {
            using (Main form = Form("Melveza"))
                Assert.Equal("The Melveza Server is stopped.", Click(form, "MenuItemServerStatus_Click").Single());
        }

        [Fact]
        public void AboutShowsAndExitCloses()
        {
            using (Main form = Form("Melveza"))
            {
                Assert.Equal("About", Click(form, "MenuItemShowAbout_Click").Single());
                // The form is shown first so the close handler acts on a modeless form, which
                // Close then disposes.
                form.Show();
                Click(form, "FileClose_Click");
                Assert.True(form.IsDisposed);
            }
        }
    }
}
