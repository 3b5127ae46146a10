/*
 * Collection fixture built once for the ServerManager tests. It makes sure an X display exists,
 * points Mono's registry at a per-run folder, and starts a TdsServer that tests query through
 * Scalar. Click and Field reach a form's non-public handlers and fields by reflection, so tests
 * can drive forms without changing their visibility. Dispose stops the SQL server, removes the
 * folder and ends the Xvfb process if it started one. Parallel tests are disabled for the assembly
 * because they all share the environment, registry and database server.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SqlServerStandIn;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ServerManager.Tests
{
    // What every test here needs: an X display for Mono's Windows Forms (a private Xvfb when none is set),
    // the SQL Server stand-in in-process, and a private registry (Mono's file store).
    public sealed class Desktop : IDisposable
    {
        public const string SaPassword = "Sm-Test-1";
        public readonly TdsServer Sql;
        readonly Process xvfb;
        /// <summary>
        /// A GUID in "N" form (32 hex digits, no dashes) gives each run its own folder.
        /// </summary>
        readonly string folder = Path.Combine(Path.GetTempPath(), "sm-tests-" + Guid.NewGuid().ToString("N"));

        public Desktop()
        {
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")))
            {
                // "-displayfd 1" makes Xvfb write the display number it picks to its standard
                // output, which the next line reads.
                xvfb = Process.Start(new ProcessStartInfo("Xvfb", "-displayfd 1 -nolisten tcp") { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
                string display = ":" + xvfb.StandardOutput.ReadLine();
                Environment.SetEnvironmentVariable("DISPLAY", display);
                setenv("DISPLAY", display, 1); // Mono's X11 driver reads the process environment
            }
            Directory.CreateDirectory(folder);
            // This has to be set before any form touches the registry.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "registry"));
            // Tests read the listening port from Sql.Port after Start instead of assuming one.
            Sql = new TdsServer(folder, "SMTEST", SaPassword, 0);
            Sql.Start();
        }

        [System.Runtime.InteropServices.DllImport("libc")]
        static extern int setenv(string name, string value, int overwrite);

        public void Dispose()
        {
            Sql.Stop();
            Directory.Delete(folder, true);
            // Xvfb is killed only when this fixture started it; a display already set is left
            // alone.
            if (xvfb != null)
                xvfb.Kill();
        }

        public object Scalar(string database, string sql)
        {
            using (SqlConnection c = new SqlConnection("Data Source=127.0.0.1," + Sql.Port + ";User ID=sa;Password=" + SaPassword + ";Initial Catalog=" + database + ";Encrypt=False;Pooling=False"))
            using (SqlCommand command = new SqlCommand(sql, c))
            {
                c.Open();
                // ExecuteScalar returns the first column of the first row, or null when there are
                // no rows.
                return command.ExecuteScalar();
            }
        }

        // Runs a form's event handler; each window it opens modally is answered and its text returned in order.
        public static List<string> Click(Form form, string handler, DialogResult answer = DialogResult.OK)
        {
            List<string> said = new List<string>();
            HashSet<Form> answered = new HashSet<Form>();
            // A Windows Forms Timer ticks on the UI thread. While the handler shows a modal
            // window, that window's message loop keeps the ticks coming, so Tick can answer the
            // window.
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += delegate
                {
                    // answered.Add lets each window be recorded only once across ticks. ToList
                    // takes a snapshot because setting DialogResult closes windows and changes
                    // OpenForms.
                    foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal && answered.Add(f)).ToList())
                    {
                        // When the window has a non-public msgbox_text field, its value is
                        // recorded; otherwise the window's title is.
                        FieldInfo text = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                        said.Add(text != null ? (string)text.GetValue(open) : open.Text);
                        open.DialogResult = answer;
                    }
                };
                timer.Start();
                // Only non-public instance methods are found. Handlers get a null sender and
                // EventArgs.Empty.
                form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            }
            return said;
        }

        public static T Field<T>(object form, string name)
        {
            // Only non-public instance fields are found, and the value is cast to T.
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }
    }

    /// <summary>
    /// Ties the "Desktop" collection name to one shared Desktop instance.
    /// </summary>
    [CollectionDefinition("Desktop")]
    public class DesktopCollection : ICollectionFixture<Desktop>
    {
    }
}
