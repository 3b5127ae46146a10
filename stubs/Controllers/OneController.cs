// Stands in for the 8-door (type 150) and 4-door (type 160) door controllers (devices) driven by
// TransmissionProcessorOne: CR-terminated request/reply lines, or the AES frame when the device has
// an encryption password. It keeps the card, schedule, holiday and unlock-schedule lists the
// service syncs to it (inactive bank, swapped in by F200) and decides card reads from them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;

namespace ControllerStandIn
{
    public class OneCard
    {
        public string Id;
        public int Schedule;          // 0 = always, else the first hardware schedule of a chain
        public DateTime? Expires;     // null = never
        public string Name = "";
    }

    /// <summary>One memory bank of the controller: everything a Sync writes.</summary>
    public class OneBank
    {
        public readonly Dictionary<string, List<int[]>> Intervals = new Dictionary<string, List<int[]>>(); // "door/sched" -> {day, start, end}
        public readonly Dictionary<string, int> Links = new Dictionary<string, int>();                      // "door/sched" -> next sched
        public readonly int?[] UnlockSchedule = new int?[8];
        public readonly Dictionary<int, DateTime[]> EventHolidays = new Dictionary<int, DateTime[]>();
        public readonly Dictionary<int, int[]> RecurringHolidays = new Dictionary<int, int[]>();            // {sMonth, sDay, sHHMM, eMonth, eDay, eHHMM}
        public readonly int[] RelayDelays = { 5, 5, 5, 5, 5, 5, 5, 5 };
        public readonly Dictionary<string, OneCard>[] Cards = Enumerable.Range(0, 8).Select(i => new Dictionary<string, OneCard>()).ToArray();
        public readonly string[] DoorNames = new string[8];
        public readonly HashSet<string> PanicSetCards = new HashSet<string>(), PanicResetCards = new HashSet<string>();
    }

    public class OneController : Controller
    {
        public readonly string Password;
        public OneBank Active = new OneBank();
        OneBank pending;
        public bool Panic;
        readonly List<string> events = new List<string>();
        readonly object gate = new object();

        public OneController(string type, string password)
            : base(type, type == "160" ? 4 : 8, type == "160" ? "MelvezaOne 4 Door Controller 36.30" : "MelvezaOne Version 8 Door 36.30")
        {
            Password = password ?? "";
        }

        protected override void Serve(NetworkStream s)
        {
            while (true)
            {
                string command = Password.Length == 0 ? ReadLine(s) : ReadFrame(s);
                if (command == null) return;
                if (command.Length == 0) continue;
                Record(command);
                string reply;
                lock (gate) reply = Handle(command);
                if (command != "F500") Log("<- " + command + " -> " + reply);
                if (Silent || reply == null) continue;
                if (Password.Length == 0) WriteLine(s, reply);
                else Write(s, Frame(reply + "\r"));
            }
        }

        string Handle(string c)
        {
            switch (c)
            {
                case "F000": return VersionLine;
                case "F500": return Status();
                case "F870": return Clock.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
                case "F905": pending = new OneBank(); return "OK";
                case "F200":
                    if (pending != null) Active = pending;
                    pending = null;
                    for (int d = 0; d < Doors.Length; d++)
                    {
                        Doors[d].RelayDelay = Active.RelayDelays[d];
                        Doors[d].Name = Active.DoorNames[d] ?? "";
                    }
                    return "OK";
                case "F271": Panic = true; return "OK";
                case "F272": Panic = false; return "OK";
            }
            if (c.Length < 4) return "ERROR";
            string code = c.Substring(0, 4), a = c.Substring(4);
            OneBank bank() { return pending ?? (pending = new OneBank()); }
            try
            {
                switch (code)
                {
                    case "F875":   // F875 ddMMyyyyHHmmss sets the controller's clock
                        clockOffset = DateTime.ParseExact(a, "ddMMyyyyHHmmss", CultureInfo.InvariantCulture) - DateTime.Now;
                        return "OK";
                    case "F010":   // F010<d><ss> unlock door d for ss seconds
                        {
                            var door = DoorAt(a.Substring(0, 1));
                            if (door == null) return "ERROR";
                            door.Pulse(Number(a.Substring(1), door.RelayDelay));
                            return "OK";
                        }
                    case "F480":
                    case "F481":
                        {
                            var door = DoorAt(a);
                            if (door == null) return "ERROR";
                            door.FirstPersonIn = code == "F481";
                            door.FirstPersonArrived = false;
                            return "OK";
                        }
                    case "F405":   // F405 a sss d HHMM HHMM
                        {
                            string key = a.Substring(0, 1) + "/" + Number(a.Substring(1, 3));
                            if (!bank().Intervals.ContainsKey(key)) bank().Intervals[key] = new List<int[]>();
                            string times = a.Substring(5);
                            int half = times.Length / 2;
                            bank().Intervals[key].Add(new[] { Number(a.Substring(4, 1)), Number(times.Substring(0, half)), Number(times.Substring(half)) });
                            return "OK";
                        }
                    case "F455":   // F455 a xxx yyy: schedule xxx continues in yyy
                        bank().Links[a.Substring(0, 1) + "/" + Number(a.Substring(1, 3))] = Number(a.Substring(4, 3));
                        return "OK";
                    case "F470":   // F470 a sss: door a is unlocked while schedule sss is in its period
                        bank().UnlockSchedule[Number(a.Substring(0, 1))] = Number(a.Substring(1, 3));
                        return "OK";
                    case "F615":   // F615 nnn MMDDYYYYHHMM MMDDYYYYHHMM
                        bank().EventHolidays[Number(a.Substring(0, 3))] = new[] { Stamp(a.Substring(3, 12)), Stamp(a.Substring(15, 12)) };
                        return "OK";
                    case "F605":   // F605 nnn MMDDHHMM MMDDHHMM
                        bank().RecurringHolidays[Number(a.Substring(0, 3))] = new[] {
                            Number(a.Substring(3, 2)), Number(a.Substring(5, 2)), Number(a.Substring(7, 4)),
                            Number(a.Substring(11, 2)), Number(a.Substring(13, 2)), Number(a.Substring(15, 4)) };
                        return "OK";
                    case "F210":   // eight 2-digit relay times
                        for (int d = 0; d < 8; d++) bank().RelayDelays[d] = Number(a.Substring(d * 2, 2), 5);
                        return "OK";
                    case "F565":   // F565 a card|sss|MMDDYYYY[|name]}card|...
                        {
                            var list = bank().Cards[Number(a.Substring(0, 1))];
                            foreach (string rec in a.Substring(1).Split('}'))
                            {
                                string[] f = rec.Split('|');
                                if (f.Length < 3) return "ERROR";
                                list[f[0]] = new OneCard
                                {
                                    Id = f[0], Schedule = Number(f[1]),
                                    Expires = f[2] == "00000000" ? (DateTime?)null : DateTime.ParseExact(f[2], "MMddyyyy", CultureInfo.InvariantCulture),
                                    Name = f.Length > 3 ? f[3] : ""
                                };
                            }
                            return "OK";
                        }
                    case "F270":
                    case "F273":
                        foreach (string id in a.Split('|')) (code == "F270" ? bank().PanicSetCards : bank().PanicResetCards).Add(id);
                        return "OK";
                }
                if (c.StartsWith("F36") && DoorAt(c.Substring(3, 1)) != null)
                {
                    bank().DoorNames[Number(c.Substring(3, 1))] = c.Substring(4);
                    return "OK";
                }
                if (c.Length == 4 && (c.StartsWith("F11") || c.StartsWith("F12") || c.StartsWith("F13")))
                {
                    var door = DoorAt(c.Substring(3));
                    if (door == null) return "ERROR";
                    door.Mode = c[2] == '1' ? DoorMode.Normal : c[2] == '2' ? DoorMode.LockDown : DoorMode.Passage;
                    Event("", door.Index, c[2] == '1' ? 7 : c[2] == '2' ? 8 : 9);
                    return "OK";
                }
            }
            catch (Exception) { }
            return "ERROR";
        }

        static DateTime Stamp(string mmddyyyyhhmm)
        {
            return DateTime.ParseExact(mmddyyyyhhmm, "MMddyyyyHHmm", CultureInfo.InvariantCulture);
        }

        void Event(string card, int door, int code)
        {
            // Events are stamped with the host's DateTime.Now rather than with Clock, so a time
            // set with F875 does not show in them here, unlike on a device, which has only its own
            // clock.
            events.Add(card + "|" + door + "|" + DateTime.Now.ToString("MMddyyyyHHmmss", CultureInfo.InvariantCulture) + "|" + code);
        }

        /// <summary>F500: 8 lock characters, 8 DPS characters, then the events since the last poll or END.</summary>
        string Status()
        {
            var sb = new StringBuilder();
            for (int d = 0; d < Doors.Length; d++) UpdateUnlockSchedule(Doors[d]);
            for (int d = 0; d < 8; d++) sb.Append(d < Doors.Length && Doors[d].Unlocked ? '1' : '0');
            for (int d = 0; d < 8; d++) sb.Append(d < Doors.Length && Doors[d].DpsOpen ? '0' : '1');
            sb.Append(events.Count == 0 ? "END" : string.Join("}", events));
            events.Clear();
            return sb.ToString();
        }

        void UpdateUnlockSchedule(Door door)
        {
            int? us = Active.UnlockSchedule[door.Index];
            bool active = us.HasValue && InSchedule(door.Index, us.Value);
            if (active != door.ScheduleActiveLast) Event("", door.Index, active ? 5 : 6);
            door.ScheduleActiveLast = active;
            if (!active) door.FirstPersonArrived = false;
            door.ScheduleUnlocked = active && !Panic && door.Mode == DoorMode.Normal && (!door.FirstPersonIn || door.FirstPersonArrived);
        }

        /// <summary>Is hardware schedule sched (with the schedules linked after it) in its period now?</summary>
        public bool InSchedule(int door, int sched)
        {
            // Schedules and holidays are judged by the host's DateTime.Now, not by Clock, so the
            // clock set with F875 has no effect on them here, unlike on a device, which keeps time
            // only by its own clock.
            DateTime now = DateTime.Now;
            int hhmm = now.Hour * 100 + now.Minute, weekday = (int)now.DayOfWeek;
            bool holiday = IsHoliday(now);
            var seen = new HashSet<int>();
            for (int s = sched; seen.Add(s);)
            {
                List<int[]> list;
                if (Active.Intervals.TryGetValue(door + "/" + s, out list))
                    foreach (var iv in list)
                        if ((iv[0] == weekday || (holiday && iv[0] == 7)) && iv[1] <= hhmm && hhmm <= iv[2]) return true;
                if (!Active.Links.TryGetValue(door + "/" + s, out s)) break;
            }
            return false;
        }

        bool IsHoliday(DateTime now)
        {
            foreach (var h in Active.EventHolidays.Values)
                if (h[0] <= now && now <= h[1]) return true;
            int md = now.Month * 1000000 + now.Day * 10000 + now.Hour * 100 + now.Minute;
            foreach (var r in Active.RecurringHolidays.Values)
            {
                int start = r[0] * 1000000 + r[1] * 10000 + r[2], end = r[3] * 1000000 + r[4] * 10000 + r[5];
                if (start <= end ? start <= md && md <= end : md >= start || md <= end) return true;
            }
            return false;
        }

        public override string PresentCard(int door, string cardId)
        {
            lock (gate)
            {
                var d = Doors[door];
                OneCard card;
                Active.Cards[door].TryGetValue(cardId, out card);
                int code;
                if (card == null) code = 1;
                else if (card.Expires.HasValue && DateTime.Today > card.Expires.Value) code = 3;
                else if (card.Schedule != 0 && !InSchedule(door, card.Schedule)) code = 2;
                else if (Panic || d.Mode == DoorMode.LockDown) code = 27;
                else
                {
                    code = 0;
                    d.Pulse(d.RelayDelay);
                    var us = Active.UnlockSchedule[door];
                    if (d.FirstPersonIn && us.HasValue && InSchedule(door, us.Value)) d.FirstPersonArrived = true;
                }
                Event(cardId, door, code);
                string result = code == 0 ? "granted" : code == 27 ? "denied: door in lock-down" :
                    "denied: " + (code == 1 ? "invalid ID" : code == 2 ? "out of schedule" : "expired");
                Log("card " + cardId + " at door " + door + ": " + result);
                return result;
            }
        }

        public override string RequestToExit(int door)
        {
            lock (gate)
            {
                Doors[door].Pulse(Doors[door].RelayDelay);
                Event("", door, 4);
            }
            return Doors[door].ToString();
        }

        // ---- AES frame: 02x5 | IV(16) | AES-256-CBC(text) | 03x5 04x5, key = password padded with '0' to 32 ----

        byte[] Key { get { return Encoding.UTF8.GetBytes(Password.PadRight(32, '0')); } }

        string ReadFrame(Stream s)
        {
            var buf = new List<byte>();
            int starts = 0;
            while (starts < 5)
            {
                int b = s.ReadByte();
                if (b < 0) return null;
                starts = b == 2 ? starts + 1 : 0;
            }
            while (true)
            {
                int b = s.ReadByte();
                if (b < 0) return null;
                buf.Add((byte)b);
                int n = buf.Count;
                if (n >= 26 && buf.Skip(n - 10).SequenceEqual(new byte[] { 3, 3, 3, 3, 3, 4, 4, 4, 4, 4 })) break;
            }
            byte[] data = buf.Take(buf.Count - 10).ToArray();
            try
            {
                using (var aes = Aes.Create())
                using (var dec = aes.CreateDecryptor(Key, data.Take(16).ToArray()))
                    return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 16, data.Length - 16)).TrimEnd('\r');
            }
            catch (CryptographicException) { return ""; }   // wrong password: nothing it can read
        }

        byte[] Frame(string text)
        {
            using (var aes = Aes.Create())
            {
                aes.GenerateIV();
                byte[] plain = Encoding.UTF8.GetBytes(text);
                byte[] cipher;
                using (var enc = aes.CreateEncryptor(Key, aes.IV)) cipher = enc.TransformFinalBlock(plain, 0, plain.Length);
                return new byte[] { 2, 2, 2, 2, 2 }.Concat(aes.IV).Concat(cipher).Concat(new byte[] { 3, 3, 3, 3, 3, 4, 4, 4, 4, 4 }).ToArray();
            }
        }
    }
}
