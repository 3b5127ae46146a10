/*
 * Runs TelviVan's SQL_Operations.CreateDatabase against an in-process TDS server registered as
 * instance TVTEST. It then checks what the call printed, the connection string it wrote to the
 * registry, and rows in the new database. xUnit builds the Instance fixture once for the test
 * class and shares it between both tests, so each test uses its own database name. CreateDatabase
 * reaches the operations type by reflection and captures the console, while Scalar opens a fresh
 * SQL login to read one value back.
 */
using System;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using Microsoft.Win32;
using SqlServerStandIn;
using Xunit;

namespace TelviVan.Tests
{
    // The SQL Server stand-in in-process as the instance .\TVTEST (SSRP on UDP 1434) with the sa password the
    // installer uses; with a private registry (Mono's file store).
    public sealed class Instance : IDisposable
    {
        public const string Name = "TVTEST";
        public const string SaPassword = "SA_PASSWORD_PLACEHOLDER";
        public readonly TdsServer Sql;
        /// <summary>
        /// The folder name uses a GUID in "N" form (32 hex digits), so each fixture gets its own
        /// folder under the temp path. It holds both the server's files and the registry store, and
        /// Dispose deletes it recursively.
        /// </summary>
        readonly string folder = Path.Combine(Path.GetTempPath(), "tv-tests-" + Guid.NewGuid().ToString("N"));

        public Instance()
        {
            Directory.CreateDirectory(folder);
            // This is set before the server starts, so HKLM reads and writes by the code under
            // test land inside the folder.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"));
            // Scalar connects through the port read back from Sql.Port, while the code under test
            // addresses the server only by instance name.
            Sql = new TdsServer(folder, Name, SaPassword, 0) { AnswerBrowser = true };
            Sql.Start();
        }

        public void Dispose()
        {
            Sql.Stop();
            Directory.Delete(folder, true);
        }
    }

    public class SQLOperationsTests : IClassFixture<Instance>
    {
        readonly Instance instance;

        public SQLOperationsTests(Instance instance)
        {
            this.instance = instance;
        }

        // SQL_Operations.CreateDatabase as Program.Main runs it; returns what it printed.
        static string CreateDatabase(string database)
        {
            Type operations = Type.GetType("TelviVan.SQL_Operations, TelviVan", true);
            TextWriter console = Console.Out;
            StringWriter output = new StringWriter();
            Console.SetOut(output);
            try
            {
                // Invoke wraps any exception in TargetInvocationException. Restoring Console.Out
                // in finally keeps later tests from writing into this buffer after a failed call.
                operations.GetMethod("CreateDatabase").Invoke(Activator.CreateInstance(operations), new object[] { database, Instance.Name });
            }
            finally
            {
                Console.SetOut(console);
            }
            return output.ToString();
        }

        object Scalar(string database, string query)
        {
            // Pooling=False makes every query open and close its own connection, so no connection
            // outlives the using block.
            using (SqlConnection c = new SqlConnection("Data Source=127.0.0.1," + instance.Sql.Port + ";User ID=sa;Password=" + Instance.SaPassword + ";Initial Catalog=" + database + ";Encrypt=False;Pooling=False"))
            using (SqlCommand command = new SqlCommand(query, c))
            {
                c.Open();
                return command.ExecuteScalar();
            }
        }

        [Fact]
        public void CreateDatabaseBuildsItSavesTheConnectionStringAndAddsTheAdmin()
        {
            CultureInfo culture = CultureInfo.CurrentCulture;
            CultureInfo.CurrentCulture = new CultureInfo("de-DE"); // the default rows must not depend on it
            try
            {
                Assert.StartsWith("Database creation complete", CreateDatabase("TvJob"));
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\HMSSERVER"))
                Assert.Equal(@"Integrated Security=False;Server=.\" + Instance.Name + ";User Id=sa;Password=" + Instance.SaPassword + ";Encrypt=False;Initial Catalog=TvJob;", key.GetValue("ConnectionString"));
            Assert.Equal("6.2.0", ((string)Scalar("TvJob", "SELECT Value FROM DatabaseParameters WHERE Parameter = 'Version'")).Trim());
            Assert.True(new TORRELIOServer.Cryptography().ComparePasswords((byte[])Scalar("TvJob", "SELECT AdminPassword FROM Cardholders WHERE AdminLogin = 'admin'"), "password"));
        }

        [Fact]
        public void SecondRunReportsTheExistingDatabaseAndLeavesIt()
        {
            CreateDatabase("TvTwice");
            // The count of 1 shows the second run neither duplicated nor removed the admin row.
            Assert.StartsWith("Error", CreateDatabase("TvTwice"));
            Assert.Equal(1, Convert.ToInt32(Scalar("TvTwice", "SELECT COUNT(*) FROM Cardholders")));
        }
    }
}
