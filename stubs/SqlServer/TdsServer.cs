// Stands in for Microsoft SQL Server: the network listener (TDS over TCP on 127.0.0.1) and the
// SQL Server Browser answer (SSRP over UDP 127.0.0.1:1434) that resolves ".\INSTANCE" to the TCP port.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    public class TdsServer
    {
        readonly string dataFolder;
        readonly string instanceName;
        readonly string saPassword;
        readonly int requestedPort;
        TcpListener listener;
        UdpClient udp;
        Thread acceptThread, udpThread;
        volatile bool running;
        readonly List<TdsSession> sessions = new List<TdsSession>();
        int nextSpid = 51;

        /// <summary>Answer SSRP on UDP 127.0.0.1:1434 (off for in-process test servers).</summary>
        public bool AnswerBrowser { get; set; }
        public int Port { get; private set; }
        public string InstanceName { get { return instanceName; } }
        public string SaPassword { get { return saPassword; } }
        internal Storage Storage { get; private set; }

        public TdsServer(string dataFolder, string instanceName, string saPassword, int port)
        {
            this.dataFolder = Path.GetFullPath(dataFolder);
            this.instanceName = instanceName ?? "MSSQLSERVER";
            this.saPassword = saPassword ?? "";
            this.requestedPort = port;
        }

        public void Start()
        {
            Directory.CreateDirectory(dataFolder);
            Storage = new Storage(dataFolder);
            // Listens on loopback only, so clients on other machines cannot connect, unlike a SQL
            // Server instance with TCP enabled.
            listener = new TcpListener(IPAddress.Loopback, requestedPort);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            running = true;
            acceptThread = new Thread(AcceptLoop) { IsBackground = true, Name = "TDS accept" };
            acceptThread.Start();
            if (AnswerBrowser)
            {
                // instances of all stand-ins on this machine, so that whichever holds UDP 1434 answers for each
                try
                {
                    Directory.CreateDirectory(InstancesFolder);
                    File.WriteAllText(InstanceFile, Port.ToString());
                }
                catch (Exception ex) { Log("cannot register the instance: " + ex.Message); }
                udpThread = new Thread(UdpLoop) { IsBackground = true, Name = "SSRP" };
                udpThread.Start();
            }
        }

        static string InstancesFolder { get { return Path.Combine(Path.GetTempPath(), "sqlserver-standin-instances"); } }
        string InstanceFile { get { return Path.Combine(InstancesFolder, instanceName.ToUpperInvariant()); } }

        public void Stop()
        {
            running = false;
            try { listener?.Stop(); } catch { }
            try { udp?.Close(); } catch { }
            if (AnswerBrowser)
                try { if (File.Exists(InstanceFile) && File.ReadAllText(InstanceFile).Trim() == Port.ToString()) File.Delete(InstanceFile); } catch { }
            TdsSession[] all;
            lock (sessions) all = sessions.ToArray();
            foreach (var s in all) s.Close();
            acceptThread?.Join(2000);
        }

        static readonly string logFile = Environment.GetEnvironmentVariable("SQLSTANDIN_LOG");

        internal static void Log(string text)
        {
            string line = DateTime.Now.ToString("HH:mm:ss.fff") + " [SqlServer] " + text;
            if (string.IsNullOrEmpty(logFile)) { Console.Error.WriteLine(line); return; }
            lock (typeof(TdsServer)) File.AppendAllText(logFile, line + Environment.NewLine);
        }

        void AcceptLoop()
        {
            while (running)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch { if (!running) return; continue; }
                client.NoDelay = true;
                TdsSession s;
                lock (sessions) { s = new TdsSession(this, client, nextSpid++); sessions.Add(s); }
                var t = new Thread(() =>
                {
                    try { s.Run(); }
                    catch (Exception ex) { if (running) Log("session " + s.Spid + " ended: " + ex.Message); }
                    finally { s.Close(); lock (sessions) sessions.Remove(s); }
                }) { IsBackground = true, Name = "TDS session" };
                t.Start();
            }
        }

        internal TdsSession[] Sessions()
        {
            lock (sessions) return sessions.ToArray();
        }

        /// <summary>
        /// SQL Server Browser: holds UDP 127.0.0.1:1434 when it is free (retrying while another stand-in
        /// holds it) and answers CLNT_UCAST_INST with the TCP port of the instance asked for.
        /// </summary>
        void UdpLoop()
        {
            bool logged = false;
            while (running)
            {
                if (udp == null)
                {
                    try
                    {
                        // Binds loopback only, whereas the SQL Server Browser listens on all
                        // interfaces.
                        udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 1434));
                        udp.Client.ReceiveTimeout = 500;
                    }
                    catch (Exception ex)
                    {
                        if (!logged) { Log("UDP 1434 is taken (" + ex.Message + "); the stand-in holding it answers for " + instanceName); logged = true; }
                        udp = null;
                        Thread.Sleep(250);
                        continue;
                    }
                }
                try
                {
                    var from = new IPEndPoint(IPAddress.Any, 0);
                    byte[] req = udp.Receive(ref from);
                    if (req.Length == 0) continue;
                    string asked = null;
                    // CLNT_BCAST_EX and CLNT_UCAST_EX get only one entry here, where the SQL
                    // Server Browser lists every instance on the machine. Any other request type,
                    // such as the DAC query, gets no answer.
                    if (req[0] == 0x04 && req.Length > 1) asked = Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0');
                    else if (req[0] != 0x02 && req[0] != 0x03) continue;
                    string name = instanceName;
                    int port = Port;
                    if (asked != null && !string.Equals(asked, instanceName, StringComparison.OrdinalIgnoreCase))
                    {
                        string file = Path.Combine(InstancesFolder, asked.ToUpperInvariant());
                        if (asked.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || !File.Exists(file) || !int.TryParse(File.ReadAllText(file).Trim(), out port)) continue;
                        name = asked;
                    }
                    // The Version field is a fixed string, whatever server the client expects.
                    string text = "ServerName;" + Environment.MachineName + ";InstanceName;" + name.ToUpperInvariant() +
                                  ";IsClustered;No;Version;10.50.1600.1;tcp;" + port + ";;";
                    byte[] body = Encoding.ASCII.GetBytes(text);
                    var resp = new byte[3 + body.Length];
                    resp[0] = 0x05;
                    resp[1] = (byte)(body.Length & 0xFF);
                    resp[2] = (byte)(body.Length >> 8);
                    Buffer.BlockCopy(body, 0, resp, 3, body.Length);
                    udp.Send(resp, resp.Length, from);
                }
                catch (SocketException ex) when (ex.SocketErrorCode == SocketError.TimedOut || ex.SocketErrorCode == SocketError.WouldBlock)
                {
                }
                catch (Exception)
                {
                    if (!running) return;
                }
            }
            try { udp?.Close(); } catch { }
        }
    }
}
