// Stands in for the one-door controllers (devices) that send card reads to the service and let it
// decide: type 110 (TransmissionProcessorJ) and type 100 (TransmissionProcessor3500, the Pico).
// Both speak CR-terminated ASCII lines; several commands may arrive in one write.
using System;
using System.Net.Sockets;
using System.Threading;

namespace ControllerStandIn
{
    /// <summary>Type 110: answers only "V"; relay and indicator commands get no reply.</summary>
    public class JController : Controller
    {
        string lastCard;

        public JController() : base("110", 1, "J Series Reader V3.00") { }

        protected override void Serve(NetworkStream s)
        {
            string line;
            while ((line = ReadLine(s)) != null)
            {
                if (line.Length == 0) continue;
                Record(line);
                if (line == "V")
                {
                    if (!Silent) WriteLine(s, VersionLine);
                    continue;
                }
                Apply(line);
            }
        }

        void Apply(string c)
        {
            var door = Doors[0];
            int n = Number(c.Substring(1));
            switch (c[0])
            {
                case '!':   // relay: !00 hold open, !ss open for ss seconds
                    if (n == 0) { door.Latched = true; door.Mode = DoorMode.Passage; }
                    else door.Pulse(n);
                    Outcome("granted, unlocked " + n + " s", n != 0);
                    break;
                case '*':   // relay closed
                    door.Latched = false;
                    door.PulseUntil = DateTime.MinValue;
                    door.Mode = DoorMode.Normal;
                    break;
                case '(':   // lock-down indication
                    door.Mode = DoorMode.LockDown;
                    break;
                case ')':   // deny indication
                    Outcome("denied", true);
                    break;
            }
            Log("<- " + c + " : " + door);
        }

        void Outcome(string text, bool forCard)
        {
            if (forCard && lastCard != null) Log("card " + lastCard + ": " + text);
            if (forCard) lastCard = null;
        }

        public override string PresentCard(int door, string cardId)
        {
            lastCard = cardId;
            SendAll(cardId + "\r");
            return "sent to the service";
        }
    }

    /// <summary>Type 100: replies with control-character markers; ETX (3) tags, SOH (1) replies, STX (2) events.</summary>
    public class PicoController : Controller
    {
        const char Soh = '\x01', Stx = '\x02', Etx = '\x03';
        Timer relock;

        public PicoController() : base("100", 1, "MelvezaPico V1.00") { }

        protected override void Serve(NetworkStream s)
        {
            string line;
            while ((line = ReadLine(s)) != null)
            {
                if (line.Length == 0) continue;
                Record(line);
                int etx = line.IndexOf(Etx);
                string c = etx < 0 ? line : line.Substring(0, etx), tag = etx < 0 ? "" : line.Substring(etx);
                string reply = Handle(c, tag);
                if (c != "F20") Log("<- " + line.Replace(Etx, '^') + " : " + Doors[0]);
                if (Silent) continue;
                WriteLine(s, reply);
                if (c != "F20" && c != "F00") WriteLine(s, StatusLine());
            }
        }

        string Handle(string c, string tag)
        {
            var door = Doors[0];
            switch (c)
            {
                case "F20": return Etx + "LOOPBACK";
                case "F00": return Soh + VersionLine;
                case "F11": door.Mode = DoorMode.Normal; return Soh + "NORMAL";
                case "F12": door.Mode = DoorMode.LockDown; return Soh + "LOCKDOWN";
                case "F13": door.Mode = DoorMode.Passage; return Soh + "PASSAGE";
            }
            if (c.StartsWith("F01"))   // F01ss: open for ss seconds, report S..1 now and S..0 when it relocks
            {
                int seconds = Number(c.Substring(3), door.RelayDelay);
                door.Pulse(seconds);
                relock?.Dispose();
                relock = new Timer(_ => SendAll(StatusLine() + "\r"), null, seconds * 1000 + 100, Timeout.Infinite);
                return Soh + "OK" + tag;
            }
            return Soh + "ERROR";
        }

        string StatusLine()
        {
            return Etx + "S" + (Doors[0].DpsOpen ? "1" : "0") + (Doors[0].Unlocked ? "1" : "0");
        }

        public override string PresentCard(int door, string cardId)
        {
            SendAll(cardId + "\r");
            return "sent to the service";
        }

        public override string RequestToExit(int door)
        {
            SendAll(Stx + "REQUEST_TO_EXIT\r");
            return "sent to the service";
        }

        public override string SetDps(int door, bool open)
        {
            Doors[0].DpsOpen = open;
            SendAll(StatusLine() + "\r");
            return Doors[0].ToString();
        }
    }
}
