using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DalvaNix.Tests
{
    // What the client's tests need: an X display for Mono's Windows Forms (a private Xvfb when none is set,
    // ending with this process) and helpers to drive a form's handlers.
    public sealed class Desktop
    {
        public Desktop()
        {
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")))
            {
                ProcessStartInfo x = new ProcessStartInfo("Xvfb", "-displayfd 1 -nolisten tcp -terminate") { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
                string display = ":" + Process.Start(x).StandardOutput.ReadLine();
                Environment.SetEnvironmentVariable("DISPLAY", display);
                setenv("DISPLAY", display, 1); // Mono's X11 driver reads the process environment
                // Xvfb -terminate ends when its last client leaves; this connection lasts as long as the process.
                XOpenDisplay(IntPtr.Zero);
            }
        }

        [DllImport("libc")]
        static extern int setenv(string name, string value, int overwrite);

        [DllImport("libX11")]
        static extern IntPtr XOpenDisplay(IntPtr name);

        // Runs a form's event handler; each window it opens modally is answered and its text returned in order.
        // A dialog of the program's own (not a message box) goes to fill, when given, which drives it.
        public static List<string> Click(Form form, string handler, DialogResult answer = DialogResult.OK, EventArgs args = null, Action<Form> fill = null)
        {
            List<string> said = new List<string>();
            HashSet<Form> answered = new HashSet<Form>(Application.OpenForms.Cast<Form>().Where(f => f.Modal));
            using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                bool busy = false; // a window opened while fill drives a dialog is for the Click inside fill
                timer.Tick += delegate
                {
                    if (busy)
                        return;
                    busy = true;
                    foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal && answered.Add(f)).ToList())
                    {
                        FieldInfo text = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                        said.Add(text != null ? (string)text.GetValue(open) : open.Text);
                        if (text == null && fill != null)
                            fill(open);
                        else
                            open.DialogResult = answer;
                    }
                    busy = false;
                };
                timer.Start();
                form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, args ?? EventArgs.Empty });
            }
            Application.DoEvents(); // takes the quit message a handler's Application.Exit leaves, so later windows still run
            return said;
        }

        public static T Field<T>(object form, string name)
        {
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }
    }

    [CollectionDefinition("Desktop")]
    public class DesktopCollection : ICollectionFixture<Desktop>
    {
    }

    // A server on 127.0.0.1 speaking the client's wire: 4-byte little-endian length + UTF-8 "code|field|…", the
    // reply framed the same way. It records each request and answers with the given function.
    public sealed class WireServer : IDisposable
    {
        public readonly List<string> Requests = new List<string>();
        readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        readonly Thread thread;
        readonly Func<string, string> answer;

        public WireServer(Func<string, string> answer)
        {
            this.answer = answer;
            listener.Start();
            thread = new Thread(Serve) { IsBackground = true };
            thread.Start();
        }

        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        void Serve()
        {
            try
            {
                while (true)
                    using (TcpClient client = listener.AcceptTcpClient())
                    {
                        NetworkStream stream = client.GetStream();
                        string request = Encoding.UTF8.GetString(Read(stream, BitConverter.ToInt32(Read(stream, 4), 0)));
                        lock (Requests) Requests.Add(request);
                        byte[] reply = Encoding.UTF8.GetBytes(answer(request));
                        stream.Write(BitConverter.GetBytes(reply.Length), 0, 4);
                        stream.Write(reply, 0, reply.Length);
                    }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
            catch (InvalidOperationException) { }
        }

        static byte[] Read(NetworkStream stream, int length)
        {
            byte[] buffer = new byte[length];
            for (int got = 0; got < length; got += stream.Read(buffer, got, length - got)) { }
            return buffer;
        }

        public void Dispose()
        {
            listener.Stop();
            thread.Join();
        }
    }
}
