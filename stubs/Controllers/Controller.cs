// Stands in for the door controllers (devices) that the service's worker threads drive over TCP.
// One simulated controller listens on 127.0.0.1 at its port; this file holds what every type shares:
// the listener, the connections, the doors and their state.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ControllerStandIn
{
    public enum DoorMode { Normal, LockDown, Passage }

    public class Door
    {
        public int Index;
        public string Name = "";
        public DoorMode Mode = DoorMode.Normal;
        public bool FirstPersonIn;
        /// <summary>First person in: a granted card has opened the current unlock-schedule period.</summary>
        public bool FirstPersonArrived;
        public bool DpsOpen;
        /// <summary>Relay held open until told otherwise (J/8000 "!00", unlock schedule).</summary>
        public bool Latched;
        public DateTime PulseUntil = DateTime.MinValue;
        public int RelayDelay = 5;
        /// <summary>One: the door's unlock schedule is in its period and holds the door open.</summary>
        public bool ScheduleUnlocked;
        internal bool ScheduleActiveLast;

        public bool Unlocked
        {
            get { return Mode == DoorMode.Passage || Latched || DateTime.Now < PulseUntil || ScheduleUnlocked; }
        }

        public void Pulse(int seconds)
        {
            PulseUntil = DateTime.Now.AddSeconds(seconds);
        }

        public override string ToString()
        {
            return string.Format("door {0}{1}: {2}, {3}{4}, DPS {5}", Index, Name.Length > 0 ? " (" + Name + ")" : "", Mode,
                Unlocked ? "unlocked" : "locked", FirstPersonIn ? ", first-person-in" : "", DpsOpen ? "open" : "closed");
        }
    }

    public abstract class Controller
    {
        public readonly string Type;
        public int Port { get; private set; }
        public readonly Door[] Doors;
        /// <summary>The reply to the version command; change it to play a controller of another model.</summary>
        public string VersionLine;
        /// <summary>When set the controller reads but answers nothing (a hung device).</summary>
        public bool Silent;
        /// <summary>How far the controller's clock, as last set by the service, is from this machine's.</summary>
        protected TimeSpan clockOffset;
        public DateTime Clock { get { return DateTime.Now + clockOffset; } }
        /// <summary>Every command received, in order.</summary>
        public readonly List<string> Received = new List<string>();
        internal Action<string> Output = delegate { };

        TcpListener listener;
        Thread acceptThread;
        readonly List<TcpClient> sessions = new List<TcpClient>();
        volatile bool stopping;

        protected Controller(string type, int doors, string version)
        {
            Type = type;
            VersionLine = version;
            Doors = new Door[doors];
            for (int i = 0; i < doors; i++) Doors[i] = new Door { Index = i };
        }

        internal void Start(int port)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);   // restart on the same port
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            acceptThread = new Thread(AcceptLoop) { IsBackground = true, Name = "controller " + Port };
            acceptThread.Start();
        }

        public bool Running { get { return !stopping; } }

        public void Stop()
        {
            stopping = true;
            try { listener.Stop(); } catch { }
            DropConnections();
            acceptThread?.Join(2000);
        }

        /// <summary>Closes every open connection (as a network adaptor reboot does).</summary>
        public void DropConnections()
        {
            lock (sessions)
            {
                foreach (var c in sessions) try { c.Close(); } catch { }
                sessions.Clear();
            }
        }

        public int ConnectionCount { get { lock (sessions) return sessions.Count; } }

        void AcceptLoop()
        {
            while (!stopping)
            {
                TcpClient c;
                try { c = listener.AcceptTcpClient(); } catch { return; }
                c.NoDelay = true;
                lock (sessions) sessions.Add(c);
                Log("connected from " + c.Client.RemoteEndPoint);
                new Thread(() => Run(c)) { IsBackground = true, Name = "controller " + Port + " session" }.Start();
            }
        }

        void Run(TcpClient c)
        {
            try { Serve(c.GetStream()); }
            catch (Exception) { }
            finally
            {
                lock (sessions) sessions.Remove(c);
                try { c.Close(); } catch { }
                if (!stopping) Log("disconnected");
            }
        }

        /// <summary>Reads and answers one connection until it closes.</summary>
        protected abstract void Serve(NetworkStream s);

        /// <summary>A card read at a door: the One decides itself, the others hand the card to the service.</summary>
        public abstract string PresentCard(int door, string cardId);

        public virtual string RequestToExit(int door) { return "not supported by type " + Type; }

        public virtual string SetDps(int door, bool open)
        {
            Doors[door].DpsOpen = open;
            return Doors[door].ToString();
        }

        public string[] ReceivedSoFar()
        {
            lock (Received) return Received.ToArray();
        }

        protected void Record(string command)
        {
            lock (Received) Received.Add(command);
        }

        protected void Log(string text)
        {
            Output(Type + "@" + Port + " " + text);
        }

        /// <summary>Sends the same bytes on every open connection (unsolicited device messages).</summary>
        protected void SendAll(string text)
        {
            byte[] b = Encoding.ASCII.GetBytes(text);
            List<TcpClient> now;
            lock (sessions) now = new List<TcpClient>(sessions);
            foreach (var c in now) Write(c.GetStream(), b);
        }

        protected static void Write(NetworkStream s, byte[] b)
        {
            try { lock (s) s.Write(b, 0, b.Length); } catch { }
        }

        protected static void WriteLine(NetworkStream s, string line)
        {
            Write(s, Encoding.ASCII.GetBytes(line + "\r"));
        }

        /// <summary>Reads one CR-terminated line (LF ignored); null when the connection closes.</summary>
        protected static string ReadLine(Stream s)
        {
            var sb = new StringBuilder();
            while (true)
            {
                int b = s.ReadByte();
                if (b < 0) return null;
                if (b == 13) return sb.ToString();
                if (b != 10) sb.Append((char)b);
            }
        }

        protected Door DoorAt(string digit)
        {
            int d;
            return int.TryParse(digit, out d) && d >= 0 && d < Doors.Length ? Doors[d] : null;
        }

        protected static int Number(string text, int fallback = 0)
        {
            int n;
            return int.TryParse(text, out n) ? n : fallback;
        }
    }
}
