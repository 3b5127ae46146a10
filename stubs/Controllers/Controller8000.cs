// Stands in for the two-door type 8 controller (device) driven by TransmissionProcessor8000:
// CR-terminated ASCII commands, one reply line to each, except the relay pulses "!ss" (door 0)
// and "^ss" (door 1), which are answered with silence.
using System;
using System.Globalization;
using System.Net.Sockets;

namespace ControllerStandIn
{
    public class Controller8000 : Controller
    {
        public Controller8000() : base("8", 2, "8000 Series V2.10") { }

        protected override void Serve(NetworkStream s)
        {
            string line;
            while ((line = ReadLine(s)) != null)
            {
                if (line.Length == 0) continue;
                Record(line);
                string reply = Handle(line);
                if (line != "V") Log("<- " + line + " : " + Doors[0] + "; " + Doors[1]);
                if (reply != null && !Silent) WriteLine(s, reply);
            }
        }

        string Handle(string c)
        {
            switch (c)
            {
                case "V": return VersionLine;
                case "L0": case "L1": case "L2":   // the mode of the controller's doors: normal, lock-down, passage
                    foreach (var d in Doors) d.Mode = c == "L0" ? DoorMode.Normal : c == "L1" ? DoorMode.LockDown : DoorMode.Passage;
                    return "OK";
                case "X0571": case "X0570": Doors[0].FirstPersonIn = c.EndsWith("1"); return "OK";
                case "X0651": case "X0650": Doors[1].FirstPersonIn = c.EndsWith("1"); return "OK";
            }
            DateTime clock;
            if (c[0] == '+' && c.Length == 14 && DateTime.TryParseExact(c.Substring(1, 12), "yyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, out clock))
            {
                clockOffset = clock - DateTime.Now;   // "+yyMMddHHmmssW" sets the clock (W the weekday, Monday 1)
                return "OK";
            }
            if (c[0] == '!' || c[0] == '^')
            {
                Doors[c[0] == '!' ? 0 : 1].Pulse(Number(c.Substring(1), 5));
                return null;
            }
            return "ERROR";
        }

        public override string PresentCard(int door, string cardId)
        {
            SendAll(cardId + "\r");
            return "sent to the service";
        }
    }
}
