// Stands in for Microsoft SQL Server: one client connection speaking TDS 7.2 (PRELOGIN, LOGIN7,
// SQL batches, RPC requests, transaction manager requests, attention) as System.Data.SqlClient sends it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    internal class RpcParam
    {
        public string Name;
        public bool Output;
        public SqlType Type;
        public object Value;
    }

    internal class TdsSession
    {
        readonly TdsServer server;
        readonly TcpClient client;
        readonly NetworkStream stream;
        public readonly int Spid;
        public int PacketSize = 4096;
        public string LoginDatabase = "master";
        public Engine Engine;
        volatile bool closed;

        public TdsSession(TdsServer server, TcpClient client, int spid)
        {
            this.server = server;
            this.client = client;
            stream = client.GetStream();
            Spid = spid;
        }

        public TdsServer Server { get { return server; } }

        public void Close()
        {
            if (closed) return;
            closed = true;
            try { Engine?.Dispose(); } catch { }
            try { client.Close(); } catch { }
        }

        // ---------- packets ----------
        bool ReadExact(byte[] buf, int off, int len)
        {
            while (len > 0)
            {
                int n = stream.Read(buf, off, len);
                if (n <= 0) return false;
                off += n; len -= n;
            }
            return true;
        }

        bool ReadMessage(out byte type, out byte status, out byte[] payload)
        {
            type = 0; status = 0; payload = null;
            var ms = new MemoryStream();
            var hdr = new byte[8];
            bool first = true;
            while (true)
            {
                if (!ReadExact(hdr, 0, 8)) return false;
                int len = (hdr[2] << 8) | hdr[3];
                if (first) { type = hdr[0]; status = hdr[1]; first = false; }
                var body = new byte[len - 8];
                if (!ReadExact(body, 0, body.Length)) return false;
                ms.Write(body, 0, body.Length);
                if ((hdr[1] & 0x01) != 0) break;
            }
            payload = ms.ToArray();
            return true;
        }

        static readonly bool dump = Environment.GetEnvironmentVariable("SQLSTANDIN_DUMP") == "1";

        internal void Send(byte type, byte[] data)
        {
            if (dump) TdsServer.Log("reply " + BitConverter.ToString(data));
            int max = Math.Max(512, PacketSize) - 8;
            int off = 0;
            byte packetId = 1;
            var buf = new byte[max + 8];
            do
            {
                int n = Math.Min(max, data.Length - off);
                bool last = off + n >= data.Length;
                buf[0] = type;
                buf[1] = (byte)(last ? 1 : 0);
                buf[2] = (byte)((n + 8) >> 8);
                buf[3] = (byte)((n + 8) & 0xFF);
                buf[4] = (byte)(Spid >> 8);
                buf[5] = (byte)(Spid & 0xFF);
                buf[6] = packetId++;
                buf[7] = 0;
                Buffer.BlockCopy(data, off, buf, 8, n);
                stream.Write(buf, 0, n + 8);
                off += n;
            } while (off < data.Length);
            stream.Flush();
        }

        // ---------- main loop ----------
        public void Run()
        {
            while (!closed)
            {
                byte type, status;
                byte[] payload;
                if (!ReadMessage(out type, out status, out payload)) return;
                switch (type)
                {
                    case 0x12: SendPrelogin(); break;
                    case 0x10: if (!Login(payload)) return; break;
                    case 0x01:
                    case 0x03:
                    case 0x0E:
                        if (Engine == null) return;
                        if ((status & 0x08) != 0 || (status & 0x10) != 0) Engine.ResetConnection((status & 0x10) != 0);
                        var w = new TdsWriter(this);
                        var started = DateTime.UtcNow;
                        try
                        {
                            if (type == 0x01) HandleBatch(payload, w);
                            else if (type == 0x03) HandleRpc(payload, w);
                            else HandleTm(payload, w);
                        }
                        catch (Exception ex)
                        {
                            TdsServer.Log("internal error: " + ex);
                            w.Error(50000, 1, 16, "Internal error in the SQL Server stand-in: " + ex.Message);
                            w.Done(TdsWriter.DoneError, 0, false);
                        }
                        Send(0x04, w.Finish());
                        if ((DateTime.UtcNow - started).TotalMilliseconds > 1000)
                            TdsServer.Log("slow request (" + (int)(DateTime.UtcNow - started).TotalMilliseconds + " ms), type " + type + ": " + (type == 0x01 ? Encoding.Unicode.GetString(payload, SkipAllHeaders(payload), Math.Min(400, payload.Length - SkipAllHeaders(payload))) : ""));
                        break;
                    case 0x06:
                        {
                            var w2 = new TdsWriter(this);
                            w2.Done(0x20, 0, false);
                            Send(0x04, w2.Finish());
                        }
                        break;
                    default:
                        TdsServer.Log("unsupported packet type " + type);
                        return;
                }
            }
        }

        /// <summary>
        /// The prelogin reply is fixed: encryption is reported as not supported, MARS as off, and
        /// the same version bytes go out on every connection, whereas SQL Server can negotiate TLS
        /// encryption and reports its own build.
        /// </summary>
        void SendPrelogin()
        {
            // options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
            var opts = new List<Tuple<byte, byte[]>>
            {
                Tuple.Create((byte)0, new byte[] { 10, 50, 0x06, 0x40, 0, 0 }),
                Tuple.Create((byte)1, new byte[] { 2 }),
                Tuple.Create((byte)2, new byte[] { 0 }),
                Tuple.Create((byte)3, new byte[0]),
                Tuple.Create((byte)4, new byte[] { 0 }),
            };
            int headerLen = opts.Count * 5 + 1;
            var ms = new MemoryStream();
            int off = headerLen;
            foreach (var o in opts)
            {
                ms.WriteByte(o.Item1);
                ms.WriteByte((byte)(off >> 8)); ms.WriteByte((byte)off);
                ms.WriteByte((byte)(o.Item2.Length >> 8)); ms.WriteByte((byte)o.Item2.Length);
                off += o.Item2.Length;
            }
            ms.WriteByte(0xFF);
            foreach (var o in opts) ms.Write(o.Item2, 0, o.Item2.Length);
            Send(0x04, ms.ToArray());
        }

        static string ReadUcs2(byte[] p, int offPos)
        {
            int off = BitConverter.ToUInt16(p, offPos);
            int len = BitConverter.ToUInt16(p, offPos + 2);
            if (len == 0 || off + len * 2 > p.Length) return "";
            return Encoding.Unicode.GetString(p, off, len * 2);
        }

        /// <summary>
        /// Only the login sa with the server's configured password is accepted, by plain string
        /// comparison; SQL Server checks the name against its own logins and can also use Windows
        /// authentication, which this reading of LOGIN7 does not parse.
        /// </summary>
        bool Login(byte[] p)
        {
            int requestedPacket = BitConverter.ToInt32(p, 8);
            string user = ReadUcs2(p, 40);
            int pOff = BitConverter.ToUInt16(p, 44), pLen = BitConverter.ToUInt16(p, 46);
            var pw = new byte[pLen * 2];
            for (int i = 0; i < pw.Length; i++)
            {
                byte b = (byte)(p[pOff + i] ^ 0xA5);
                pw[i] = (byte)((b << 4) | (b >> 4));
            }
            string password = Encoding.Unicode.GetString(pw);
            string database = ReadUcs2(p, 68);
            var w = new TdsWriter(this);
            if (!string.Equals(user, "sa", StringComparison.OrdinalIgnoreCase) || password != server.SaPassword)
            {
                w.Error(18456, 1, 14, "Login failed for user '" + user + "'.");
                w.Done(TdsWriter.DoneError, 0, false);
                Send(0x04, w.Finish());
                return false;
            }
            if (string.IsNullOrEmpty(database)) database = "master";
            string canonical = server.Storage.FindDatabase(database);
            if (canonical == null)
            {
                w.Error(4060, 1, 11, "Cannot open database \"" + database + "\" requested by the login. The login failed.");
                w.Error(18456, 1, 14, "Login failed for user '" + user + "'.");
                w.Done(TdsWriter.DoneError, 0, false);
                Send(0x04, w.Finish());
                return false;
            }
            LoginDatabase = canonical;
            Engine = new Engine(this);
            Engine.UseDatabase(canonical, null);
            w.EnvChange(1, canonical, "master");
            w.Info(5701, 2, 0, "Changed database context to '" + canonical + "'.");
            w.EnvChangeBytes(7, TdsWriter.Collation, new byte[0]);
            w.EnvChange(2, "us_english", "");
            w.Info(5703, 1, 0, "Changed language setting to us_english.");
            if (requestedPacket >= 512 && requestedPacket <= 32767) PacketSize = requestedPacket;
            w.EnvChange(4, PacketSize.ToString(), "4096");
            w.LoginAck();
            w.Done(0, 0, false);
            Send(0x04, w.Finish());
            return true;
        }

        static int SkipAllHeaders(byte[] p)
        {
            if (p.Length >= 4)
            {
                int total = BitConverter.ToInt32(p, 0);
                if (total >= 4 && total <= p.Length && total < 1024) return total;
            }
            return 0;
        }

        void HandleBatch(byte[] p, TdsWriter w)
        {
            int start = SkipAllHeaders(p);
            string sql = Encoding.Unicode.GetString(p, start, p.Length - start);
            Engine.ExecuteBatch(sql, w);
        }

        void HandleTm(byte[] p, TdsWriter w)
        {
            int pos = SkipAllHeaders(p);
            int req = BitConverter.ToUInt16(p, pos);
            Engine.TransactionRequest(req, w);
        }

        void HandleRpc(byte[] p, TdsWriter w)
        {
            var r = new TdsReader(p, SkipAllHeaders(p));
            while (!r.End)
            {
                string proc;
                int nameLen = r.UShort();
                if (nameLen == 0xFFFF)
                {
                    int id = r.UShort();
                    proc = id == 10 ? "sp_executesql" : id == 11 ? "sp_prepare" : id == 12 ? "sp_execute" : id == 13 ? "sp_prepexec" : id == 15 ? "sp_unprepare" : "proc#" + id;
                }
                else proc = r.Ucs2(nameLen);
                r.UShort(); // option flags
                var ps = new List<RpcParam>();
                while (!r.End)
                {
                    byte b = r.Peek();
                    if (b == 0x80 || b == 0xFF || b == 0xFE) { r.Byte(); break; }
                    var prm = new RpcParam();
                    prm.Name = r.Ucs2(r.Byte());
                    byte flags = r.Byte();
                    prm.Output = (flags & 1) != 0;
                    r.ReadTypedValue(out prm.Type, out prm.Value);
                    ps.Add(prm);
                }
                Engine.ExecuteRpc(proc, ps, w);
            }
        }
    }

    /// <summary>Reads TDS values from a request payload.</summary>
    internal class TdsReader
    {
        readonly byte[] p;
        int pos;
        public TdsReader(byte[] p, int pos) { this.p = p; this.pos = pos; }
        public bool End { get { return pos >= p.Length; } }
        public byte Peek() { return p[pos]; }
        public byte Byte() { return p[pos++]; }
        public int UShort() { int v = BitConverter.ToUInt16(p, pos); pos += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(p, pos); pos += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(p, pos); pos += 8; return v; }
        public byte[] Bytes(int n) { var b = new byte[n]; Buffer.BlockCopy(p, pos, b, 0, n); pos += n; return b; }
        public string Ucs2(int chars) { string s = Encoding.Unicode.GetString(p, pos, chars * 2); pos += chars * 2; return s; }

        byte[] ReadPlp()
        {
            ulong total = (ulong)Long();
            if (total == 0xFFFFFFFFFFFFFFFF) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int chunk = Int();
                if (chunk == 0) break;
                ms.Write(p, pos, chunk);
                pos += chunk;
            }
            return ms.ToArray();
        }

        /// <summary>
        /// Only the parameter types handled below are read. Any other type, such as a table-valued
        /// or sql_variant parameter, throws NotSupportedException, which Run turns into error
        /// 50000, while SQL Server accepts those types. A parameter of the null type 0x1F becomes a
        /// null INT here.
        /// </summary>
        public void ReadTypedValue(out SqlType type, out object value)
        {
            byte t = Byte();
            value = null;
            switch (t)
            {
                case 0x1F: type = SqlType.Parse("INT"); return;
                case 0x30: type = SqlType.Parse("TINYINT"); value = (long)Byte(); return;
                case 0x32: type = SqlType.Parse("BIT"); value = Byte() != 0; return;
                case 0x34: type = SqlType.Parse("SMALLINT"); value = (long)BitConverter.ToInt16(Bytes(2), 0); return;
                case 0x38: type = SqlType.Parse("INT"); value = (long)Int(); return;
                case 0x7F: type = SqlType.Parse("BIGINT"); value = Long(); return;
                case 0x3B: type = SqlType.Parse("REAL"); value = (double)BitConverter.ToSingle(Bytes(4), 0); return;
                case 0x3E: type = SqlType.Parse("FLOAT"); value = BitConverter.ToDouble(Bytes(8), 0); return;
                case 0x3D: type = SqlType.Parse("DATETIME"); value = DecodeDateTime(Bytes(8)); return;
                case 0x3A: type = SqlType.Parse("DATETIME"); value = DecodeSmallDateTime(Bytes(4)); return;
                case 0x3C: type = SqlType.Parse("MONEY"); value = DecodeMoney(Bytes(8)); return;
                case 0x7A: type = SqlType.Parse("MONEY"); value = Int() / 10000m; return;
            }
            if (t == 0x26 || t == 0x68 || t == 0x6D || t == 0x6F || t == 0x6E || t == 0x24 ||
                t == 0x6A || t == 0x6C || t == 0x37 || t == 0x3F)
            {
                int max = Byte();
                int prec = 0, scale = 0;
                if (t == 0x6A || t == 0x6C || t == 0x37 || t == 0x3F) { prec = Byte(); scale = Byte(); }
                int len = Byte();
                byte[] d = len == 0 ? null : Bytes(len);
                switch (t)
                {
                    case 0x26:
                        type = SqlType.Parse(max == 8 ? "BIGINT" : max == 4 ? "INT" : max == 2 ? "SMALLINT" : "TINYINT");
                        if (d != null) value = len == 8 ? BitConverter.ToInt64(d, 0) : len == 4 ? BitConverter.ToInt32(d, 0) : len == 2 ? BitConverter.ToInt16(d, 0) : (long)d[0];
                        if (value is int) value = (long)(int)value;
                        if (value is short) value = (long)(short)value;
                        return;
                    case 0x68: type = SqlType.Parse("BIT"); if (d != null) value = d[0] != 0; return;
                    case 0x6D: type = SqlType.Parse("FLOAT"); if (d != null) value = len == 8 ? BitConverter.ToDouble(d, 0) : BitConverter.ToSingle(d, 0); return;
                    case 0x6F: type = SqlType.Parse("DATETIME"); if (d != null) value = len == 8 ? DecodeDateTime(d) : DecodeSmallDateTime(d); return;
                    case 0x6E: type = SqlType.Parse("MONEY"); if (d != null) value = len == 8 ? DecodeMoney(d) : BitConverter.ToInt32(d, 0) / 10000m; return;
                    case 0x24: type = SqlType.Parse("UNIQUEIDENTIFIER"); if (d != null) value = new Guid(d).ToString().ToUpperInvariant(); return;
                    default:
                        type = SqlType.Parse("DECIMAL(" + prec + "," + scale + ")");
                        if (d != null) value = DecodeDecimal(d, scale);
                        return;
                }
            }
            if (t == 0x28) { type = SqlType.Parse("DATE"); int len = Byte(); if (len > 0) value = DecodeDate(Bytes(len), 0); return; }
            // TIME, DATETIME2 and DATETIMEOFFSET parameters all become DATETIME values here. The
            // two offset bytes of a DATETIMEOFFSET are read past and dropped, and a TIME is added
            // to 1900-01-01, whereas SQL Server keeps each type and the offset.
            if (t == 0x29 || t == 0x2A || t == 0x2B)
            {
                int scale = Byte();
                int len = Byte();
                type = SqlType.Parse("DATETIME");
                if (len == 0) return;
                var d = Bytes(len);
                int tlen = t == 0x2B ? len - 5 : t == 0x2A ? len - 3 : len;
                ulong ticks = 0;
                for (int i = tlen - 1; i >= 0; i--) ticks = (ticks << 8) | d[i];
                for (int i = scale; i < 7; i++) ticks *= 10;
                if (t == 0x29) value = new DateTime(1900, 1, 1).AddTicks((long)ticks);
                else value = DecodeDate(d, tlen).AddTicks((long)ticks);
                return;
            }
            if (t == 0xA5 || t == 0xA7 || t == 0xAD || t == 0xAF || t == 0xE7 || t == 0xEF)
            {
                int max = UShort();
                if (t == 0xA7 || t == 0xAF || t == 0xE7 || t == 0xEF) Bytes(5);
                byte[] d;
                if (max == 0xFFFF) d = ReadPlp();
                else { int len = UShort(); d = len == 0xFFFF ? null : Bytes(len); }
                bool unicode = t == 0xE7 || t == 0xEF;
                bool binary = t == 0xA5 || t == 0xAD;
                string n = max == 0xFFFF ? "MAX" : (unicode ? Math.Max(1, max / 2) : Math.Max(1, max)).ToString();
                type = SqlType.Parse((t == 0xA5 ? "VARBINARY" : t == 0xAD ? "BINARY" : t == 0xA7 ? "VARCHAR" : t == 0xAF ? "CHAR" : t == 0xE7 ? "NVARCHAR" : "NCHAR") + "(" + n + ")");
                if (d != null) value = binary ? (object)d : unicode ? Encoding.Unicode.GetString(d) : TdsWriter.Ansi.GetString(d);
                return;
            }
            if (t == 0x22 || t == 0x23 || t == 0x63)
            {
                Int();
                if (t != 0x22) Bytes(5);
                int len = Int();
                byte[] d = len < 0 ? null : Bytes(len);
                type = SqlType.Parse(t == 0x22 ? "IMAGE" : t == 0x23 ? "TEXT" : "NTEXT");
                if (d != null) value = t == 0x22 ? (object)d : t == 0x63 ? Encoding.Unicode.GetString(d) : TdsWriter.Ansi.GetString(d);
                return;
            }
            // An XML parameter is taken as NVARCHAR(MAX) text, and any schema collection it names
            // is read past and ignored, unlike SQL Server, which keeps the xml type and validates
            // typed XML against that schema.
            if (t == 0xF1)
            {
                byte schemaPresent = Byte();
                if (schemaPresent != 0) { Ucs2(Byte()); Ucs2(Byte()); Ucs2(UShort()); }
                var d = ReadPlp();
                type = SqlType.Parse("NVARCHAR(MAX)");
                if (d != null) value = Encoding.Unicode.GetString(d);
                return;
            }
            throw new NotSupportedException("parameter type 0x" + t.ToString("X2"));
        }

        static DateTime DecodeDateTime(byte[] d)
        {
            int days = BitConverter.ToInt32(d, 0);
            uint ticks = BitConverter.ToUInt32(d, 4);
            return new DateTime(1900, 1, 1).AddDays(days).AddTicks((long)Math.Round(ticks * (10000000.0 / 300)));
        }

        static DateTime DecodeSmallDateTime(byte[] d)
        {
            return new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2));
        }

        static DateTime DecodeDate(byte[] d, int off)
        {
            int days = d[off] | (d[off + 1] << 8) | (d[off + 2] << 16);
            return new DateTime(1, 1, 1).AddDays(days);
        }

        static decimal DecodeMoney(byte[] d)
        {
            long v = ((long)BitConverter.ToInt32(d, 0) << 32) | BitConverter.ToUInt32(d, 4);
            return v / 10000m;
        }

        static decimal DecodeDecimal(byte[] d, int scale)
        {
            bool positive = d[0] == 1;
            int lo = d.Length > 4 ? BitConverter.ToInt32(d, 1) : 0;
            int mid = d.Length > 8 ? BitConverter.ToInt32(d, 5) : 0;
            int hi = d.Length > 12 ? BitConverter.ToInt32(d, 9) : 0;
            return new decimal(lo, mid, hi, !positive, (byte)scale);
        }
    }
}
