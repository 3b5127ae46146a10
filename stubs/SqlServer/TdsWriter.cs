// Stands in for Microsoft SQL Server: the tokens of its tabular result stream (COLMETADATA, TABNAME,
// COLINFO, ROW, DONE, ERROR, ENVCHANGE, LOGINACK, RETURNSTATUS, RETURNVALUE).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    internal class ColumnInfo
    {
        public string Name;
        public SqlType Type;
        public bool Nullable = true;
        public bool Identity;
        public bool Key;
        public bool Hidden;
        public string BaseTable;
        public string BaseColumn;
    }

    internal class TdsWriter
    {
        public static readonly Encoding Ansi = GetAnsi();
        /// <summary>
        /// One fixed collation is sent for the login and for every character column, whereas SQL
        /// Server reports the actual collation of each database and column.
        /// </summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        public const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10;

        static Encoding GetAnsi()
        {
            try { return Encoding.GetEncoding(1252); } catch { return Encoding.GetEncoding(28591); }
        }

        readonly TdsSession session;
        readonly MemoryStream ms = new MemoryStream();
        bool pending;
        byte pendingToken;
        ushort pendingStatus;
        long pendingCount;
        public bool InProc;
        public bool HadError;

        public TdsWriter(TdsSession session) { this.session = session; }

        void Flush()
        {
            if (!pending) return;
            pending = false;
            WriteDone(pendingToken, (ushort)(pendingStatus | DoneMore), pendingCount);
        }

        public int CurCmd;

        void WriteDone(byte token, ushort status, long count)
        {
            B(token); U16(status); U16(pendingCmd); I64(count);
        }
        int pendingCmd;

        public byte[] Finish()
        {
            if (pending) { pending = false; WriteDone(pendingToken, pendingStatus, pendingCount); }
            else if (ms.Length == 0) { pendingCmd = 0; WriteDone(0xFD, 0, 0); }
            return ms.ToArray();
        }

        // ---------- primitives ----------
        void B(int b) { ms.WriteByte((byte)b); }
        void U16(int v) { ms.WriteByte((byte)v); ms.WriteByte((byte)(v >> 8)); }
        void I32(int v) { var b = BitConverter.GetBytes(v); ms.Write(b, 0, 4); }
        void I64(long v) { var b = BitConverter.GetBytes(v); ms.Write(b, 0, 8); }
        void Raw(byte[] b) { ms.Write(b, 0, b.Length); }
        void BVarChar(string s) { s = s ?? ""; B(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }
        void USVarChar(string s) { s = s ?? ""; U16(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }

        byte[] Token(Action body)
        {
            var saved = ms.Position;
            body();
            return null;
        }

        void WithLength(byte token, Action<TdsWriter> body, bool longLen = false)
        {
            var inner = new TdsWriter(session);
            body(inner);
            var data = inner.ms.ToArray();
            B(token);
            if (longLen) I32(data.Length); else U16(data.Length);
            Raw(data);
        }

        // ---------- tokens ----------
        public void Error(int number, int state, int cls, string message)
        {
            Flush();
            HadError = true;
            Message(0xAA, number, state, cls, message);
        }

        public void Info(int number, int state, int cls, string message)
        {
            Flush();
            Message(0xAB, number, state, cls, message);
        }

        void Message(byte token, int number, int state, int cls, string message)
        {
            WithLength(token, w =>
            {
                // Every error and info message carries an empty procedure name and line number 1,
                // whereas SQL Server reports the procedure and line the message came from.
                w.I32(number); w.B(state); w.B(cls);
                w.USVarChar(message);
                w.BVarChar(session.Server.InstanceName);
                w.BVarChar("");
                w.I32(1);
            });
        }

        public void EnvChange(int type, string newValue, string oldValue)
        {
            Flush();
            WithLength(0xE3, w => { w.B(type); w.BVarChar(newValue); w.BVarChar(oldValue); });
        }

        public void EnvChangeBytes(int type, byte[] newValue, byte[] oldValue)
        {
            Flush();
            WithLength(0xE3, w => { w.B(type); w.B(newValue.Length); w.Raw(newValue); w.B(oldValue.Length); w.Raw(oldValue); });
        }

        /// <summary>
        /// The acknowledged TDS version, program name and version bytes are fixed values, while SQL
        /// Server acknowledges the TDS version agreed with the client and reports its own build.
        /// </summary>
        public void LoginAck()
        {
            Flush();
            WithLength(0xAD, w =>
            {
                w.B(1);
                w.Raw(new byte[] { 0x72, 0x09, 0x00, 0x02 });
                w.BVarChar("Microsoft SQL Server");
                w.Raw(new byte[] { 10, 50, 0x06, 0x40 });
            });
        }

        public void Done(ushort status, long count, bool hasCount)
        {
            Flush();
            pending = true;
            pendingToken = (byte)(InProc ? 0xFF : 0xFD);
            pendingStatus = (ushort)(status | (hasCount ? DoneCount : 0));
            pendingCount = hasCount ? count : 0;
            pendingCmd = CurCmd;
        }

        public void DoneProc(ushort status)
        {
            Flush();
            pendingCmd = 0xE0;
            WriteDone(0xFE, status, 0);
        }

        public void ReturnStatus(int value)
        {
            Flush();
            B(0x79); I32(value);
        }

        public void ReturnValue(int ordinal, string name, SqlType type, object value)
        {
            Flush();
            B(0xAC);
            U16(ordinal);
            BVarChar(name);
            B(0x01);
            I32(0);
            U16(0x09);
            TypeInfo(type, null, true);
            Value(type, value, true);
        }

        public void ColMetadata(List<ColumnInfo> cols)
        {
            Flush();
            B(0x81);
            U16(cols.Count);
            foreach (var c in cols)
            {
                I32(0);
                int flags = 0;
                if (c.Nullable) flags |= 0x01;
                if (c.Identity) flags |= 0x10; else if (c.BaseTable != null) flags |= 0x08;
                U16(flags);
                TypeInfo(c.Type, c.BaseTable ?? "", c.Nullable);
                BVarChar(c.Name);
            }
        }

        /// <summary>Browse-mode metadata: TABNAME and COLINFO after COLMETADATA.</summary>
        public void BrowseInfo(List<ColumnInfo> cols)
        {
            var tables = new List<string>();
            foreach (var c in cols)
                if (c.BaseTable != null && !tables.Exists(t => string.Equals(t, c.BaseTable, StringComparison.OrdinalIgnoreCase))) tables.Add(c.BaseTable);
            WithLength(0xA4, w =>
            {
                foreach (var t in tables) { w.B(1); w.USVarChar(t); }
            });
            WithLength(0xA5, w =>
            {
                for (int i = 0; i < cols.Count; i++)
                {
                    var c = cols[i];
                    int tn = c.BaseTable == null ? 0 : tables.FindIndex(t => string.Equals(t, c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1;
                    int status = 0;
                    if (tn == 0) status |= 0x04;
                    if (c.Key) status |= 0x08;
                    if (c.Hidden) status |= 0x10;
                    bool diff = tn != 0 && c.BaseColumn != null && c.BaseColumn != c.Name;
                    if (diff) status |= 0x20;
                    w.B(i + 1); w.B(tn); w.B(status);
                    if (diff) w.BVarChar(c.BaseColumn);
                }
            });
        }

        public void Row(List<ColumnInfo> cols, object[] values)
        {
            Flush();
            B(0xD1);
            for (int i = 0; i < cols.Count; i++) Value(cols[i].Type, values[i], cols[i].Nullable);
        }

        // ---------- types ----------
        static byte TdsType(SqlType t)
        {
            // Some types go out under different TDS types than SQL Server uses. MONEY and
            // SMALLMONEY are sent as DECIMAL with precision 19 rather than as money, and
            // UNIQUEIDENTIFIER and XML are sent as NVARCHAR rather than as GUID or xml. Character
            // and binary types with a negative length or more than 8000 bytes are sent as the
            // TEXT, NTEXT or IMAGE types.
            switch (t.Name)
            {
                case "CHAR": return t.Length > 8000 || t.Length < 0 ? (byte)0x23 : (byte)0xAF;
                case "VARCHAR": return t.Length > 8000 || t.Length < 0 ? (byte)0x23 : (byte)0xA7;
                case "NCHAR": return t.Length > 4000 || t.Length < 0 ? (byte)0x63 : (byte)0xEF;
                case "NVARCHAR": case "XML": return t.Length > 4000 || t.Length < 0 ? (byte)0x63 : (byte)0xE7;
                case "TEXT": return 0x23;
                case "NTEXT": return 0x63;
                case "INT": case "BIGINT": case "SMALLINT": case "TINYINT": return 0x26;
                case "BIT": return 0x68;
                case "FLOAT": case "REAL": return 0x6D;
                case "DECIMAL": case "MONEY": case "SMALLMONEY": return 0x6A;
                case "BINARY": return t.Length > 8000 || t.Length < 0 ? (byte)0x22 : (byte)0xAD;
                case "VARBINARY": return t.Length > 8000 || t.Length < 0 ? (byte)0x22 : (byte)0xA5;
                case "IMAGE": return 0x22;
                case "TIMESTAMP": case "ROWVERSION": return 0xAD;
                case "UNIQUEIDENTIFIER": return 0xE7;
                default:
                    if (t.IsDate) return 0x6F;
                    return 0xE7;
            }
        }

        static int IntLen(SqlType t)
        {
            return t.Name == "BIGINT" ? 8 : t.Name == "INT" ? 4 : t.Name == "SMALLINT" ? 2 : 1;
        }

        /// <summary>NOT NULL columns of fixed-size types go out with the fixed TDS type (no length byte).</summary>
        static byte FixedType(SqlType t)
        {
            switch (t.Name)
            {
                case "INT": return 0x38;
                case "BIGINT": return 0x7F;
                case "SMALLINT": return 0x34;
                case "TINYINT": return 0x30;
                case "BIT": return 0x32;
                case "FLOAT": case "REAL": return 0x3E;
                default: return t.IsDate ? (byte)0x3D : (byte)0;
            }
        }

        void TypeInfo(SqlType t, string table, bool nullable)
        {
            byte tt = TdsType(t);
            if (!nullable && FixedType(t) != 0) { B(FixedType(t)); return; }
            B(tt);
            switch (tt)
            {
                case 0x26: B(IntLen(t)); break;
                case 0x68: B(1); break;
                case 0x6D: B(8); break;
                case 0x6F: B(8); break;
                case 0x6A: B(17); B(t.Name == "DECIMAL" ? Math.Max(1, Math.Min(38, t.Precision)) : 19); B(t.Scale); break;
                case 0xAF: case 0xA7: U16(t.Length); Raw(Collation); break;
                case 0xEF: case 0xE7: U16(t.Name == "UNIQUEIDENTIFIER" ? 72 : t.Length * 2); Raw(Collation); break;
                case 0xAD: case 0xA5: U16(t.Name == "TIMESTAMP" || t.Name == "ROWVERSION" ? 8 : t.Length); break;
                case 0x23: case 0x63: case 0x22:
                    I32(0x7FFFFFFF);
                    if (tt != 0x22) Raw(Collation);
                    if (table != null)
                    {
                        if (table.Length == 0) B(0);
                        else { B(1); USVarChar(table); }
                    }
                    break;
            }
        }

        /// <summary>
        /// Every TEXT, NTEXT or IMAGE value is sent with this fixed 16-byte text pointer and an
        /// 8-byte timestamp of zeros, whereas SQL Server sends a real pointer and timestamp for the
        /// stored value.
        /// </summary>
        static readonly byte[] TextPtr = new byte[16];

        void Value(SqlType t, object v, bool nullable)
        {
            byte tt = TdsType(t);
            if (v is DBNull) v = null;
            byte ft = nullable ? (byte)0 : FixedType(t);
            if (ft != 0)
            {
                switch (ft)
                {
                    case 0x32: B(v != null && Convert.ToBoolean(v) ? 1 : 0); return;
                    case 0x3E: Raw(BitConverter.GetBytes(v == null ? 0.0 : Convert.ToDouble(v))); return;
                    case 0x3D:
                        {
                            var d = v == null ? new DateTime(1900, 1, 1) : (DateTime)v;
                            int days = (int)(d.Date - new DateTime(1900, 1, 1)).TotalDays;
                            uint ticks = (uint)Math.Round(d.TimeOfDay.Ticks * 300.0 / 10000000.0);
                            if (ticks >= 25920000) { ticks = 0; days++; }
                            I32(days); I32((int)ticks);
                            return;
                        }
                    default:
                        ms.Write(BitConverter.GetBytes(v == null ? 0L : Convert.ToInt64(v)), 0, IntLen(t));
                        return;
                }
            }
            switch (tt)
            {
                case 0x26:
                    if (v == null) { B(0); return; }
                    {
                        long l = Convert.ToInt64(v);
                        int n = IntLen(t);
                        B(n);
                        var b = BitConverter.GetBytes(l);
                        ms.Write(b, 0, n);
                    }
                    return;
                case 0x68:
                    if (v == null) { B(0); return; }
                    B(1); B(Convert.ToBoolean(v) ? 1 : 0); return;
                case 0x6D:
                    if (v == null) { B(0); return; }
                    B(8); Raw(BitConverter.GetBytes(Convert.ToDouble(v))); return;
                case 0x6F:
                    if (v == null) { B(0); return; }
                    {
                        var d = (DateTime)v;
                        int days = (int)(d.Date - new DateTime(1900, 1, 1)).TotalDays;
                        uint ticks = (uint)Math.Round(d.TimeOfDay.Ticks * 300.0 / 10000000.0);
                        if (ticks >= 25920000) { ticks = 0; days++; }
                        B(8); I32(days); I32((int)ticks);
                    }
                    return;
                case 0x6A:
                    if (v == null) { B(0); return; }
                    {
                        decimal dv = Convert.ToDecimal(v);
                        dv = Math.Round(dv, t.Scale, MidpointRounding.AwayFromZero);
                        bool neg = dv < 0;
                        if (neg) dv = -dv;
                        for (int i = 0; i < t.Scale; i++) dv *= 10;
                        dv = decimal.Truncate(dv);
                        int[] bits = decimal.GetBits(dv);
                        B(17); B(neg ? 0 : 1);
                        I32(bits[0]); I32(bits[1]); I32(bits[2]); I32(0);
                    }
                    return;
                case 0xAF: case 0xA7:
                    if (v == null) { U16(0xFFFF); return; }
                    {
                        var b = Ansi.GetBytes(Convert.ToString(v));
                        if (b.Length > t.Length) Array.Resize(ref b, t.Length);
                        U16(b.Length); Raw(b);
                    }
                    return;
                case 0xEF: case 0xE7:
                    if (v == null) { U16(0xFFFF); return; }
                    {
                        var b = Encoding.Unicode.GetBytes(Convert.ToString(v));
                        if (b.Length > 8000) Array.Resize(ref b, 8000);
                        U16(b.Length); Raw(b);
                    }
                    return;
                case 0xAD: case 0xA5:
                    if (v == null) { U16(0xFFFF); return; }
                    {
                        var b = (byte[])v;
                        U16(b.Length); Raw(b);
                    }
                    return;
                case 0x23: case 0x63: case 0x22:
                    if (v == null) { B(0); return; }
                    {
                        byte[] b = tt == 0x22 ? (byte[])v : tt == 0x63 ? Encoding.Unicode.GetBytes(Convert.ToString(v)) : Ansi.GetBytes(Convert.ToString(v));
                        B(16); Raw(TextPtr); Raw(new byte[8]);
                        I32(b.Length); Raw(b);
                    }
                    return;
            }
        }
    }
}
