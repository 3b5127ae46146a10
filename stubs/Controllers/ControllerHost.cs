// Stands in for the door controllers (devices) and their network adaptor: holds the simulated
// controllers of one run (each on its own 127.0.0.1 port) and the adaptor port that
// RebootNetworkAdaptor talks to (port 87 on a real device), and, when asked, the devices' answers to
// the client's UDP device search (TCPIPSearch). Tests start it in-process.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ControllerStandIn
{
    public class ControllerHost : IDisposable
    {
        readonly List<Controller> controllers = new List<Controller>();
        TcpListener adaptor;
        UdpClient searchOne, searchAdaptor;
        DateTime adaptorLoggedIn = DateTime.MinValue;
        /// <summary>The adaptor's password, sent as "PASS" + password.</summary>
        public string AdaptorPassword = "11111";
        public int AdaptorPort { get; private set; }
        public int AdaptorReboots { get; private set; }
        public event Action<string> Output = delegate { };

        /// <summary>Starts a controller of the given type (150, 160, 100, 110, 8) on the port (0 = a free one).</summary>
        public Controller Add(string type, int port = 0, string password = "")
        {
            Controller c;
            switch (type)
            {
                case "150": case "160": c = new OneController(type, password); break;
                case "110": c = new JController(); break;
                case "100": c = new PicoController(); break;
                case "8": c = new Controller8000(); break;
                default: throw new ArgumentException("unknown controller type " + type);
            }
            c.Output = text => Output(text);
            c.Start(port);
            lock (controllers) controllers.Add(c);
            Output("controller type " + type + " listening on 127.0.0.1:" + c.Port + (password.Length > 0 ? " (encrypted)" : ""));
            return c;
        }

        /// <summary>Starts the network adaptor listener (a real device has it on port 87).</summary>
        public int AddAdaptor(int port = 87)
        {
            adaptor = new TcpListener(IPAddress.Loopback, port);
            adaptor.Start();
            AdaptorPort = ((IPEndPoint)adaptor.LocalEndpoint).Port;
            new Thread(AdaptorLoop) { IsBackground = true, Name = "adaptor" }.Start();
            Output("network adaptor listening on 127.0.0.1:" + AdaptorPort);
            return AdaptorPort;
        }

        /// <summary>
        /// Answers the device searches, which are broadcasts: "HighpowerDeviceSearch" on UDP 3050 is
        /// answered by each MelvezaOne to the searcher's port 3051 with one character, then
        /// "MAC|port|model"; the 4 bytes 00 00 00 F6 on UDP 30718 are answered by each legacy
        /// controller (100, 110, 8) to the sender with 30 bytes whose bytes 24-29 are the MAC.
        /// The listeners take the wildcard address to receive broadcasts; the answers are sent
        /// from 127.0.0.1, the controllers' address. Run it only in a network namespace of its own.
        /// </summary>
        public void StartDiscovery(int onePort = 3050, int adaptorPort = 30718)
        {
            searchOne = SearchListener(onePort);
            searchAdaptor = SearchListener(adaptorPort);
            new Thread(() => SearchLoop(searchOne, false)) { IsBackground = true, Name = "search " + onePort }.Start();
            new Thread(() => SearchLoop(searchAdaptor, true)) { IsBackground = true, Name = "search " + adaptorPort }.Start();
            Output("answering device searches on UDP " + onePort + " and " + adaptorPort);
        }

        static UdpClient SearchListener(int port)
        {
            var u = new UdpClient();
            u.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            u.Client.Bind(new IPEndPoint(IPAddress.Any, port));
            return u;
        }

        void SearchLoop(UdpClient u, bool legacy)
        {
            while (true)
            {
                IPEndPoint from = null;
                byte[] query;
                try { query = u.Receive(ref from); } catch { return; }
                bool asked = legacy ? query.SequenceEqual(new byte[] { 0x00, 0x00, 0x00, 0xF6 })
                                    : Encoding.ASCII.GetString(query) == "HighpowerDeviceSearch";
                if (!asked) continue;
                Controller[] answering;
                lock (controllers) answering = controllers.Where(c => c.Running && (c is OneController) != legacy).ToArray();
                foreach (var c in answering)
                {
                    // The MAC in each answer is made up here from the fixed bytes 02 00 00, the
                    // type number and the two bytes of the port, while a real device reports its
                    // own hardware address.
                    byte[] mac = { 0x02, 0x00, 0x00, byte.Parse(c.Type), (byte)(c.Port >> 8), (byte)c.Port };
                    byte[] reply;
                    if (legacy)
                    {
                        reply = new byte[30];
                        Array.Copy(mac, 0, reply, 24, 6);
                    }
                    else
                        reply = Encoding.ASCII.GetBytes("#" + BitConverter.ToString(mac) + "|" + c.Port + "|HighpowerOne " + c.Doors.Length + " Door");
                    using (var s = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
                        s.Send(reply, reply.Length, new IPEndPoint(from.Address, legacy ? from.Port : 3051));
                    Output("search from " + from + ": answered for type " + c.Type + " port " + c.Port);
                }
            }
        }

        public Controller this[int port]
        {
            get { lock (controllers) return controllers.LastOrDefault(c => c.Port == port && c.Running); }
        }

        public string PresentCard(int port, int door, string cardId)
        {
            return Find(port, door).PresentCard(door, cardId);
        }

        Controller Find(int port, int door)
        {
            var c = this[port];
            if (c == null) throw new ArgumentException("no controller on port " + port);
            if (door < 0 || door >= c.Doors.Length) throw new ArgumentException("controller on port " + port + " has doors 0-" + (c.Doors.Length - 1));
            return c;
        }

        /// <summary>One console line: card, rex, dps, status, help.</summary>
        public string Execute(string line)
        {
            string[] w = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (w.Length == 0) return "";
            try
            {
                switch (w[0].ToLowerInvariant())
                {
                    case "card": return PresentCard(int.Parse(w[1]), int.Parse(w[2]), w[3]);
                    case "rex": return Find(int.Parse(w[1]), int.Parse(w[2])).RequestToExit(int.Parse(w[2]));
                    case "dps": return Find(int.Parse(w[1]), int.Parse(w[2])).SetDps(int.Parse(w[2]), w[3] == "open");
                    case "status":
                        var sb = new StringBuilder();
                        lock (controllers)
                            foreach (var c in controllers)
                            {
                                sb.AppendLine("type " + c.Type + " port " + c.Port + ", " + c.ConnectionCount + " connection(s), clock " + c.Clock.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                                foreach (var d in c.Doors) sb.AppendLine("  " + d);
                                var one = c as OneController;
                                if (one != null)
                                    for (int d = 0; d < c.Doors.Length; d++)
                                        if (one.Active.Cards[d].Count > 0)
                                            sb.AppendLine("  door " + d + " cards: " + string.Join(", ", one.Active.Cards[d].Values.Select(k => k.Id + "/" + k.Schedule.ToString("000"))));
                            }
                        return sb.ToString().TrimEnd();
                }
            }
            catch (Exception ex) when (ex is FormatException || ex is IndexOutOfRangeException || ex is ArgumentException)
            {
                return "error: " + ex.Message;
            }
            return "commands: card <port> <door> <cardid> | rex <port> <door> | dps <port> <door> open|closed | status | quit";
        }

        void AdaptorLoop()
        {
            while (true)
            {
                TcpClient c;
                try { c = adaptor.AcceptTcpClient(); } catch { return; }
                new Thread(() => AdaptorSession(c)) { IsBackground = true }.Start();
            }
        }

        // The adaptor's commands carry no terminator: "PASS<password>" (answered with a CR line)
        // and, on a later connection, "REBOOT" (no answer), which drops every controller connection.
        void AdaptorSession(TcpClient c)
        {
            using (c)
            {
                var s = c.GetStream();
                s.ReadTimeout = 10000;
                var text = new StringBuilder();
                var buf = new byte[64];
                try
                {
                    int n;
                    while ((n = s.Read(buf, 0, buf.Length)) > 0)
                    {
                        text.Append(Encoding.UTF8.GetString(buf, 0, n));
                        string t = text.ToString();
                        if (t.StartsWith("PASS") && t.Length >= 4 + AdaptorPassword.Length)
                        {
                            bool ok = t.Substring(4) == AdaptorPassword;
                            if (ok) adaptorLoggedIn = DateTime.Now;
                            Output("adaptor: " + (ok ? "logged in" : "wrong password"));
                            byte[] r = Encoding.ASCII.GetBytes(ok ? "OK\r" : "ERROR\r");
                            s.Write(r, 0, r.Length);
                            text.Clear();
                        }
                        else if (t == "REBOOT")
                        {
                            if (DateTime.Now - adaptorLoggedIn < TimeSpan.FromSeconds(60))
                            {
                                AdaptorReboots++;
                                Output("adaptor: rebooting, dropping controller connections");
                                lock (controllers) foreach (var k in controllers) k.DropConnections();
                            }
                            else Output("adaptor: REBOOT refused, not logged in");
                            text.Clear();
                        }
                    }
                }
                catch (Exception) { }
            }
        }

        public void Dispose()
        {
            try { adaptor?.Stop(); } catch { }
            searchOne?.Close();
            searchAdaptor?.Close();
            lock (controllers)
            {
                foreach (var c in controllers) c.Stop();
                controllers.Clear();
            }
        }
    }
}
