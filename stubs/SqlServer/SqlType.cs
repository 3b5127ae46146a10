// Stands in for Microsoft SQL Server: its data types (CHAR(n), VARCHAR(n), BIT, INT, BIGINT, DATETIME,
// BINARY(n), IMAGE, ...) and the implicit conversions between them and quoted text.
using System;
using System.Globalization;
using System.Text;

namespace SqlServerStandIn
{
    internal class SqlServerError : Exception
    {
        public readonly int Number;
        public readonly byte Class;
        public SqlServerError(int number, int cls, string message) : base(message) { Number = number; Class = (byte)cls; }
    }

    internal class SqlType
    {
        public string Name;      // upper case base name
        public int Length;       // -1 = MAX, 0 = not given
        public int Precision, Scale;

        public static SqlType Parse(string text)
        {
            var t = new SqlType();
            text = text.Trim();
            int p = text.IndexOf('(');
            string name = (p < 0 ? text : text.Substring(0, p)).Trim().Trim('[', ']').ToUpperInvariant();
            if (name.StartsWith("SYS.")) name = name.Substring(4);
            t.Name = name;
            if (p >= 0)
            {
                string args = text.Substring(p + 1).TrimEnd(')', ' ');
                var parts = args.Split(',');
                if (parts[0].Trim().Equals("MAX", StringComparison.OrdinalIgnoreCase)) t.Length = -1;
                else
                {
                    int.TryParse(parts[0].Trim(), out t.Length);
                    if (parts.Length > 1) int.TryParse(parts[1].Trim(), out t.Scale);
                }
            }
            switch (t.Name)
            {
                case "CHARACTER": t.Name = "CHAR"; break;
                case "INTEGER": t.Name = "INT"; break;
                case "DEC": case "NUMERIC": t.Name = "DECIMAL"; break;
                case "DOUBLE": t.Name = "FLOAT"; break;
                case "SYSNAME": t.Name = "NVARCHAR"; t.Length = 128; break;
                // SQL Server has no BOOLEAN type and rejects it in a declaration, but this stub
                // reads it as BIT.
                case "BOOLEAN": t.Name = "BIT"; break;
            }
            if (t.Name == "DECIMAL") { t.Precision = t.Length == 0 ? 18 : t.Length; t.Length = 0; }
            if (t.Name == "MONEY" || t.Name == "SMALLMONEY") { t.Precision = 19; t.Scale = 4; }
            // A left-out length always becomes 1 here for CHAR, NCHAR and BINARY, and 30 for the
            // varying kinds. SQL Server gives all six types 1 in declarations and 30 in CAST and
            // CONVERT.
            if ((t.Name == "CHAR" || t.Name == "NCHAR" || t.Name == "BINARY" || t.Name == "VARCHAR" || t.Name == "NVARCHAR" || t.Name == "VARBINARY") && t.Length == 0)
                t.Length = (t.Name == "CHAR" || t.Name == "NCHAR" || t.Name == "BINARY") ? 1 : 30;
            return t;
        }

        public override string ToString()
        {
            if (Name == "DECIMAL") return "DECIMAL(" + Precision + "," + Scale + ")";
            if (IsString || IsBinaryKind && Name != "IMAGE") return Name + "(" + (Length < 0 ? "MAX" : Length.ToString()) + ")";
            return Name;
        }

        public bool IsString { get { return Name == "CHAR" || Name == "VARCHAR" || Name == "NCHAR" || Name == "NVARCHAR" || Name == "TEXT" || Name == "NTEXT" || Name == "UNIQUEIDENTIFIER" || Name == "XML"; } }
        public bool IsFixedString { get { return Name == "CHAR" || Name == "NCHAR"; } }
        public bool IsInteger { get { return Name == "INT" || Name == "BIGINT" || Name == "SMALLINT" || Name == "TINYINT"; } }
        public bool IsBinaryKind { get { return Name == "BINARY" || Name == "VARBINARY" || Name == "IMAGE" || Name == "TIMESTAMP" || Name == "ROWVERSION"; } }
        public bool IsDate { get { return Name == "DATETIME" || Name == "SMALLDATETIME" || Name == "DATE" || Name == "DATETIME2" || Name == "TIME" || Name == "DATETIMEOFFSET"; } }
        public bool IsNumeric { get { return IsInteger || Name == "DECIMAL" || Name == "FLOAT" || Name == "REAL" || Name == "MONEY" || Name == "SMALLMONEY"; } }

        /// <summary>The SQLite column type used to store values of this type.</summary>
        public string StorageType
        {
            get
            {
                if (IsInteger || Name == "BIT") return "INTEGER";
                if (Name == "FLOAT" || Name == "REAL") return "REAL";
                if (Name == "DECIMAL" || Name == "MONEY" || Name == "SMALLMONEY") return "NUMERIC";
                if (IsBinaryKind) return "BLOB";
                if (IsDate) return "TEXT";
                return "TEXT COLLATE CIRT";
            }
        }

        // ---------- conversions ----------
        public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
        static readonly string[] DateFormats =
        {
            "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-M-d H:m:s.fff", "yyyy-M-d H:m:s",
            "yyyy-M-d H:m", "yyyy-M-d", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff",
            "M/d/yyyy h:mm:ss tt", "M/d/yyyy h:mm tt", "M/d/yyyy H:mm:ss", "M/d/yyyy H:mm", "M/d/yyyy", "M/d/yyyy h:mm:ss.fff tt", "M/d/yyyy H:mm:ss.fff",
            "yyyy/M/d H:m:s", "yyyy/M/d", "M-d-yyyy H:m:s", "M-d-yyyy", "d MMM yyyy", "d MMM yyyy H:m:s", "MMM d yyyy h:mmtt", "MMM d yyyy H:m:s",
            "yyyy-M-d h:m:s tt", "yyyy-M-d H:m:s.ff", "yyyy-M-d H:m:s.f", "M/d/yyyy h:mm:ss.ff tt"
        };

        /// <summary>Rounds to SQL Server's DATETIME precision (1/300 s).</summary>
        public static DateTime RoundDateTime(DateTime d)
        {
            long t300 = (long)Math.Round(d.TimeOfDay.Ticks * 300.0 / 10000000.0);
            return d.Date.AddMilliseconds(Math.Round(t300 * 1000.0 / 300));
        }

        /// <summary>
        /// Parsing ignores SET DATEFORMAT and SET LANGUAGE, which SQL Server honours for ambiguous
        /// strings. The fixed patterns read month first, so '3/4/2020' is March 4. After them the
        /// invariant culture and then the machine's culture are tried.
        /// </summary>
        public static bool TryParseDate(string s, out DateTime d)
        {
            s = s.Trim();
            if (DateTime.TryParseExact(s, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out d)) return true;
            if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out d)) return true;
            if (DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out d)) return true;
            return false;
        }

        public static bool TryParseDateStrict(string s, out DateTime d)
        {
            return DateTime.TryParseExact(s.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out d);
        }

        public static string DateToStorage(DateTime d) { return RoundDateTime(d).ToString(DateFormat, CultureInfo.InvariantCulture); }

        static string Describe(object v)
        {
            if (v is string) return "varchar value '" + v + "'";
            return "value '" + Convert.ToString(v, CultureInfo.InvariantCulture) + "'";
        }

        /// <summary>Converts any value to what is stored in SQLite for a column of this type.</summary>
        public object ToStorage(object v)
        {
            if (v == null || v is DBNull) return null;
            if (v is int) v = (long)(int)v;
            if (v is short) v = (long)(short)v;
            if (v is byte && !(IsBinaryKind)) v = (long)(byte)v;
            if (Name == "BIT")
            {
                if (v is bool) return (bool)v ? 1L : 0L;
                if (v is long) return (long)v != 0 ? 1L : 0L;
                if (v is double) return (double)v != 0 ? 1L : 0L;
                if (v is decimal) return (decimal)v != 0 ? 1L : 0L;
                if (v is string)
                {
                    string s = ((string)v).Trim();
                    if (s.Equals("true", StringComparison.OrdinalIgnoreCase)) return 1L;
                    if (s.Equals("false", StringComparison.OrdinalIgnoreCase)) return 0L;
                    double dv;
                    if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out dv)) return dv != 0 ? 1L : 0L;
                }
                throw new SqlServerError(245, 16, "Conversion failed when converting the " + Describe(v) + " to data type bit.");
            }
            if (IsInteger)
            {
                // No range check is made: 300 for TINYINT or 3000000000 for INT is kept as a long,
                // where SQL Server raises an arithmetic overflow error.
                if (v is long) return v;
                if (v is bool) return (bool)v ? 1L : 0L;
                if (v is double) return (long)Math.Truncate((double)v);
                if (v is decimal) return (long)decimal.Truncate((decimal)v);
                if (v is string)
                {
                    long lv;
                    if (long.TryParse(((string)v).Trim(), NumberStyles.AllowLeadingSign | NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite, CultureInfo.InvariantCulture, out lv)) return lv;
                }
                if (v is byte[])
                {
                    var b = (byte[])v; long r = 0;
                    foreach (var x in b) r = (r << 8) | x;
                    return r;
                }
                throw new SqlServerError(245, 16, "Conversion failed when converting the " + Describe(v) + " to data type " + Name.ToLowerInvariant() + ".");
            }
            if (Name == "FLOAT" || Name == "REAL")
            {
                if (v is string)
                {
                    double dv;
                    if (double.TryParse(((string)v).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out dv)) return dv;
                    throw new SqlServerError(8114, 16, "Error converting data type varchar to float.");
                }
                if (v is bool) return (bool)v ? 1.0 : 0.0;
                if (v is DateTime) throw new SqlServerError(529, 16, "Explicit conversion from data type datetime to float is not allowed.");
                return Convert.ToDouble(v, CultureInfo.InvariantCulture);
            }
            if (Name == "DECIMAL" || Name == "MONEY" || Name == "SMALLMONEY")
            {
                decimal dv;
                if (v is string)
                {
                    if (!decimal.TryParse(((string)v).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out dv))
                        throw new SqlServerError(8114, 16, "Error converting data type varchar to numeric.");
                }
                else if (v is bool) dv = (bool)v ? 1 : 0;
                else dv = Convert.ToDecimal(v, CultureInfo.InvariantCulture);
                // Only the scale is applied and the precision is never checked, so 12345.6 fits
                // DECIMAL(3,1) here while SQL Server fails with an arithmetic overflow. Results
                // with a fraction are kept as double, not as an exact decimal.
                dv = Math.Round(dv, Scale, MidpointRounding.AwayFromZero);
                if (dv == decimal.Truncate(dv) && Math.Abs(dv) < long.MaxValue) return (long)dv;
                return (double)dv;
            }
            if (IsDate)
            {
                DateTime d;
                if (v is DateTime) d = (DateTime)v;
                else if (v is string)
                {
                    string s = ((string)v).Trim();
                    if (s.Length == 0) d = new DateTime(1900, 1, 1);
                    else if (!TryParseDate(s, out d))
                        throw new SqlServerError(241, 16, "Conversion failed when converting date and/or time from character string.");
                }
                else if (v is long || v is double || v is decimal) d = new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, CultureInfo.InvariantCulture));
                else throw new SqlServerError(206, 16, "Operand type clash: " + v.GetType().Name + " is incompatible with datetime");
                if (Name == "DATE") d = d.Date;
                // Every date kind is rounded to DATETIME's 1/300-second steps and stored with
                // milliseconds. So DATETIME2 and TIME lose sub-millisecond digits, SMALLDATETIME
                // keeps its seconds and DATETIMEOFFSET drops its offset. Numbers become days after
                // 1900-01-01 even for DATE, which SQL Server refuses to convert from int.
                return DateToStorage(d);
            }
            if (IsBinaryKind)
            {
                byte[] b;
                if (v is byte[]) b = (byte[])v;
                else if (v is long)
                {
                    long lv = (long)v;
                    b = (lv >= int.MinValue && lv <= int.MaxValue)
                        ? new[] { (byte)(lv >> 24), (byte)(lv >> 16), (byte)(lv >> 8), (byte)lv }
                        : new[] { (byte)(lv >> 56), (byte)(lv >> 48), (byte)(lv >> 40), (byte)(lv >> 32), (byte)(lv >> 24), (byte)(lv >> 16), (byte)(lv >> 8), (byte)lv };
                }
                else if (v is bool) b = new[] { (byte)((bool)v ? 1 : 0) };
                else if (v is string) b = TdsWriter.Ansi.GetBytes((string)v);
                else throw new SqlServerError(257, 16, "Implicit conversion from data type " + v.GetType().Name + " to binary is not allowed.");
                return b;
            }
            // strings
            string str;
            // Doubles are written with round-trip precision, e.g. 1.0/3 as 0.3333333333333333. SQL
            // Server's default float-to-varchar conversion keeps at most six digits and gives
            // 0.333333.
            if (v is string) str = (string)v;
            else if (v is DateTime) str = ((DateTime)v).ToString("MMM d yyyy h:mmtt", CultureInfo.InvariantCulture);
            else if (v is bool) str = (bool)v ? "1" : "0";
            else if (v is byte[]) str = TdsWriter.Ansi.GetString((byte[])v);
            else if (v is double) str = ((double)v).ToString("R", CultureInfo.InvariantCulture);
            else str = Convert.ToString(v, CultureInfo.InvariantCulture);
            if (IsFixedString) str = str.TrimEnd(' ');
            return str;
        }

        /// <summary>Checks a value for a column of this type (truncation), returns it as stored.</summary>
        public object ToColumn(object v, string column)
        {
            object s = ToStorage(v);
            if (s == null) return null;
            if (Length > 0)
            {
                if (s is string && ((string)s).Length > Length)
                {
                    string t = (string)s;
                    if (t.TrimEnd(' ').Length > Length) throw new SqlServerError(8152, 16, "String or binary data would be truncated.");
                    s = t.Substring(0, Length);
                }
                if (s is byte[])
                {
                    var b = (byte[])s;
                    if (b.Length > Length) throw new SqlServerError(8152, 16, "String or binary data would be truncated.");
                    if (Name == "BINARY" && b.Length < Length) { var nb = new byte[Length]; Buffer.BlockCopy(b, 0, nb, 0, b.Length); s = nb; }
                }
            }
            return s;
        }

        /// <summary>CONVERT/CAST and procedure parameters: silently truncates to the length.</summary>
        public object Convert_(object v)
        {
            object s = ToStorage(v);
            if (s == null) return null;
            if (Length > 0)
            {
                if (s is string && ((string)s).Length > Length) s = ((string)s).Substring(0, Length);
                if (s is byte[])
                {
                    var b = (byte[])s;
                    if (b.Length != Length && (Name == "BINARY" || b.Length > Length))
                    {
                        var nb = new byte[Length];
                        Buffer.BlockCopy(b, 0, nb, 0, Math.Min(b.Length, Length));
                        s = nb;
                    }
                }
            }
            return s;
        }

        /// <summary>Converts a stored SQLite value to the CLR value sent to the client.</summary>
        public object ToClient(object v)
        {
            if (v == null || v is DBNull) return null;
            try
            {
                if (Name == "BIT") return v is bool ? v : (object)(Convert.ToDouble(v is string ? ToStorage(v) : v, CultureInfo.InvariantCulture) != 0);
                if (IsInteger)
                {
                    long l = v is string ? (long)ToStorage(v) : Convert.ToInt64(v, CultureInfo.InvariantCulture);
                    return l;
                }
                if (Name == "FLOAT" || Name == "REAL") return Convert.ToDouble(v is string ? ToStorage(v) : v, CultureInfo.InvariantCulture);
                if (Name == "DECIMAL" || Name == "MONEY" || Name == "SMALLMONEY")
                    return Math.Round(Convert.ToDecimal(v is string ? ToStorage(v) : v, CultureInfo.InvariantCulture), Scale, MidpointRounding.AwayFromZero);
                if (IsDate)
                {
                    if (v is DateTime) return v;
                    DateTime d;
                    if (v is string && TryParseDate((string)v, out d)) return d;
                    return DateTime.Parse((string)ToStorage(v), CultureInfo.InvariantCulture);
                }
                if (IsBinaryKind)
                {
                    var b = v as byte[] ?? (byte[])ToStorage(v);
                    if (Name == "BINARY" && Length > 0 && b.Length < Length) { var nb = new byte[Length]; Buffer.BlockCopy(b, 0, nb, 0, b.Length); b = nb; }
                    return b;
                }
            }
            catch (SqlServerError) { throw; }
            catch (Exception) { throw new SqlServerError(245, 16, "Conversion failed when converting the value '" + v + "' to data type " + Name.ToLowerInvariant() + "."); }
            string s;
            if (v is string) s = (string)v;
            else if (v is byte[]) s = TdsWriter.Ansi.GetString((byte[])v);
            else if (v is double) s = ((double)v).ToString("R", CultureInfo.InvariantCulture);
            else s = Convert.ToString(v, CultureInfo.InvariantCulture);
            if (IsFixedString && Length > 0 && s.Length < Length) s = s.PadRight(Length);
            return s;
        }
    }
}
