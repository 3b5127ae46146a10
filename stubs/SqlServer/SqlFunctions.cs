// Stands in for Microsoft SQL Server: its CI_AS collation (case-insensitive, blind to trailing spaces)
// and the built-in functions (GETDATE, DATEADD, CONVERT, LEN, ...) as SQLite functions.
using System;
using System.Globalization;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    internal static class SqlFunctions
    {
        [ThreadStatic] public static SqlServerError PendingError;
        [ThreadStatic] public static TdsSession CurrentSession;

        public static void RegisterAll()
        {
            foreach (var t in typeof(SqlFunctions).GetNestedTypes(System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public))
                if (t.IsSubclassOf(typeof(SqliteFunction))) SqliteFunction.RegisterFunction(t);
        }

        static void Fail(SqlServerError e) { if (PendingError == null) PendingError = e; }

        static string Unpad(string s) { return s.TrimEnd(' '); }

        [SqliteFunction(Name = "CIRT", FuncType = FunctionType.Collation)]
        public class Cirt : SqliteFunction
        {
            public override int Compare(string a, string b)
            {
                return string.Compare(Unpad(a), Unpad(b), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase);
            }
        }

        /// <summary>__co(type, value): converts a value compared with a column of the type.</summary>
        [SqliteFunction(Name = "__co", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Co : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                try { return SqlType.Parse((string)args[0]).ToStorage(args[1]); }
                catch (SqlServerError e) { Fail(e); return null; }
            }
        }

        /// <summary>__cv(type, value, column): converts a value stored into a column (truncation checked).</summary>
        [SqliteFunction(Name = "__cv", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class Cv : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                try { return SqlType.Parse((string)args[0]).ToColumn(args[1], (string)args[2]); }
                catch (SqlServerError e) { Fail(e); return null; }
            }
        }

        [SqliteFunction(Name = "__convert", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class ConvertFn : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                try
                {
                    var t = SqlType.Parse((string)args[0]);
                    object v = args[1];
                    if (v == null || v is DBNull) return null;
                    int style = args.Length > 2 && args[2] != null && !(args[2] is DBNull) ? Convert.ToInt32(args[2]) : 0;
                    // Unlike SQL Server, which ignores the style when the value is already a
                    // string, a string that parses as a date is reformatted with the style here.
                    if (t.IsString && v is string && SqlType.TryParseDateStrict((string)v, out DateTime d) && style != 0)
                        return FormatDate(d, style);
                    return t.Convert_(v);
                }
                catch (SqlServerError e) { Fail(e); return null; }
            }
        }

        static string FormatDate(DateTime d, int style)
        {
            switch (style)
            {
                case 101: return d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture);
                case 103: return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
                case 108: return d.ToString("HH:mm:ss", CultureInfo.InvariantCulture);
                case 112: return d.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
                case 120: return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                case 121: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
                case 126: return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture);
                // Every style not listed above, such as 104 or 110, gets this format here,
                // although SQL Server has its own format for each of them. This format also does
                // not pad the day and hour to two places with spaces, as SQL Server's style 100
                // does.
                default: return d.ToString("MMM d yyyy h:mmtt", CultureInfo.InvariantCulture);
            }
        }

        [SqliteFunction(Name = "__getdate", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetDate : SqliteFunction
        {
            public override object Invoke(object[] args) { return SqlType.DateToStorage(DateTime.Now); }
        }

        [SqliteFunction(Name = "__getutcdate", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetUtcDate : SqliteFunction
        {
            public override object Invoke(object[] args) { return SqlType.DateToStorage(DateTime.UtcNow); }
        }

        static DateTime? ToDate(object v)
        {
            if (v == null || v is DBNull) return null;
            if (v is DateTime) return (DateTime)v;
            if (v is string)
            {
                if (SqlType.TryParseDate((string)v, out DateTime d)) return d;
                Fail(new SqlServerError(241, 16, "Conversion failed when converting date and/or time from character string."));
                return null;
            }
            return new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, CultureInfo.InvariantCulture));
        }

        static string Part(object p)
        {
            string s = Convert.ToString(p).ToLowerInvariant();
            switch (s)
            {
                case "yy": case "yyyy": case "year": return "year";
                case "qq": case "q": case "quarter": return "quarter";
                case "mm": case "m": case "month": return "month";
                case "dy": case "y": case "dayofyear": return "dayofyear";
                case "dd": case "d": case "day": return "day";
                case "wk": case "ww": case "week": return "week";
                case "dw": case "w": case "weekday": return "weekday";
                case "hh": case "hour": return "hour";
                case "mi": case "n": case "minute": return "minute";
                case "ss": case "s": case "second": return "second";
                case "ms": case "millisecond": return "millisecond";
                default: return s;
            }
        }

        [SqliteFunction(Name = "__dateadd", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateAdd : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                var d = ToDate(args[2]);
                if (d == null || args[1] == null || args[1] is DBNull) return null;
                double n = Convert.ToDouble(args[1], CultureInfo.InvariantCulture);
                int ni = (int)Math.Truncate(n);
                DateTime r;
                switch (Part(args[0]))
                {
                    case "year": r = d.Value.AddYears(ni); break;
                    case "quarter": r = d.Value.AddMonths(3 * ni); break;
                    case "month": r = d.Value.AddMonths(ni); break;
                    case "week": r = d.Value.AddDays(7 * ni); break;
                    case "hour": r = d.Value.AddHours(ni); break;
                    case "minute": r = d.Value.AddMinutes(ni); break;
                    case "second": r = d.Value.AddSeconds(ni); break;
                    case "millisecond": r = d.Value.AddMilliseconds(ni); break;
                    // Here an unrecognised date part adds days, where SQL Server rejects an
                    // invalid date part with an error.
                    default: r = d.Value.AddDays(ni); break;
                }
                return SqlType.DateToStorage(r);
            }
        }

        [SqliteFunction(Name = "__datediff", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateDiff : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                var a = ToDate(args[1]); var b = ToDate(args[2]);
                if (a == null || b == null) return null;
                DateTime x = a.Value, y = b.Value;
                switch (Part(args[0]))
                {
                    case "year": return (long)(y.Year - x.Year);
                    case "quarter": return (long)((y.Year * 4 + (y.Month - 1) / 3) - (x.Year * 4 + (x.Month - 1) / 3));
                    case "month": return (long)((y.Year * 12 + y.Month) - (x.Year * 12 + x.Month));
                    case "week": return (long)Math.Floor((y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).TotalDays / 7);
                    case "hour": return (long)((y.Date - x.Date).TotalHours + y.Hour - x.Hour);
                    case "minute": return (long)Math.Floor((Trunc(y, TimeSpan.TicksPerMinute) - Trunc(x, TimeSpan.TicksPerMinute)).TotalMinutes);
                    case "second": return (long)Math.Floor((Trunc(y, TimeSpan.TicksPerSecond) - Trunc(x, TimeSpan.TicksPerSecond)).TotalSeconds);
                    // The difference is returned as a long, so a span of more than about 24 days
                    // in milliseconds does not give SQL Server's int overflow error.
                    case "millisecond": return (long)(y - x).TotalMilliseconds;
                    default: return (long)(y.Date - x.Date).TotalDays;
                }
            }
            static DateTime Trunc(DateTime d, long unit) { return new DateTime(d.Ticks - d.Ticks % unit); }
        }

        [SqliteFunction(Name = "__datepart", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class DatePart : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                var d = ToDate(args[1]);
                if (d == null) return null;
                var x = d.Value;
                switch (Part(args[0]))
                {
                    case "year": return (long)x.Year;
                    case "quarter": return (long)((x.Month - 1) / 3 + 1);
                    case "month": return (long)x.Month;
                    case "dayofyear": return (long)x.DayOfYear;
                    case "week": return (long)CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(x, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                    // Sunday is always 1 here, as if DATEFIRST were 7; SQL Server numbers weekdays
                    // according to SET DATEFIRST.
                    case "weekday": return (long)x.DayOfWeek + 1;
                    case "hour": return (long)x.Hour;
                    case "minute": return (long)x.Minute;
                    case "second": return (long)x.Second;
                    case "millisecond": return (long)x.Millisecond;
                    // An unrecognised date part returns the day of the month here, where SQL
                    // Server raises an error.
                    default: return (long)x.Day;
                }
            }
        }

        [SqliteFunction(Name = "__len", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Len : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull) return null;
                return (long)Unpad(Convert.ToString(args[0], CultureInfo.InvariantCulture)).Length;
            }
        }

        [SqliteFunction(Name = "__charindex", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class CharIndex : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[1] == null || args[0] is DBNull || args[1] is DBNull) return null;
                string find = Convert.ToString(args[0]), s = Convert.ToString(args[1]);
                int start = args.Length > 2 && args[2] != null && !(args[2] is DBNull) ? Math.Max(1, Convert.ToInt32(args[2])) : 1;
                if (start > s.Length) return 0L;
                // An empty search string finds a match at the start position here, for example 1
                // for ('', 'abc'), where SQL Server's CHARINDEX returns 0.
                return (long)(s.IndexOf(find, start - 1, StringComparison.OrdinalIgnoreCase) + 1);
            }
        }

        [SqliteFunction(Name = "__left", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Left : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull || args[1] == null || args[1] is DBNull) return null;
                // A negative length is clamped to 0 and gives an empty string here, where SQL
                // Server raises an invalid length parameter error.
                string s = Convert.ToString(args[0]); int n = Math.Max(0, Convert.ToInt32(args[1]));
                return n >= s.Length ? s : s.Substring(0, n);
            }
        }

        [SqliteFunction(Name = "__right", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Right : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull || args[1] == null || args[1] is DBNull) return null;
                // A negative length also gives an empty string here, where SQL Server raises an
                // invalid length parameter error.
                string s = Convert.ToString(args[0]); int n = Math.Max(0, Convert.ToInt32(args[1]));
                return n >= s.Length ? s : s.Substring(s.Length - n);
            }
        }

        [SqliteFunction(Name = "__concat", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class Concat : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                var sb = new StringBuilder();
                foreach (var a in args) if (a != null && !(a is DBNull)) sb.Append(ToText(a));
                return sb.ToString();
            }
        }

        /// <summary>__add(a, b): T-SQL '+', string concatenation when either side is text.</summary>
        [SqliteFunction(Name = "__add", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Add : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                object a = args[0], b = args[1];
                if (a == null || b == null || a is DBNull || b is DBNull) return null;
                if (a is string && b is string) return (string)a + (string)b;
                if (a is string || b is string)
                {
                    string s = a is string ? (string)a : (string)b;
                    object n = a is string ? b : a;
                    double dv;
                    if (!double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out dv))
                    {
                        Fail(new SqlServerError(245, 16, "Conversion failed when converting the varchar value '" + s + "' to data type int."));
                        return null;
                    }
                    if (n is long && dv == Math.Truncate(dv)) return (long)n + (long)dv;
                    // When the number is a long and the string is not a whole number, such as 1 +
                    // '1.5', this returns 2.5. SQL Server instead converts the string to int and
                    // fails with error 245.
                    return Convert.ToDouble(n, CultureInfo.InvariantCulture) + dv;
                }
                if (a is byte[] && b is byte[])
                {
                    var x = (byte[])a; var y = (byte[])b; var r = new byte[x.Length + y.Length];
                    Buffer.BlockCopy(x, 0, r, 0, x.Length); Buffer.BlockCopy(y, 0, r, x.Length, y.Length);
                    return r;
                }
                if (a is long && b is long) return (long)a + (long)b;
                return Convert.ToDouble(a, CultureInfo.InvariantCulture) + Convert.ToDouble(b, CultureInfo.InvariantCulture);
            }
        }

        static string ToText(object a)
        {
            if (a is double) return ((double)a).ToString("R", CultureInfo.InvariantCulture);
            if (a is byte[]) return TdsWriter.Ansi.GetString((byte[])a);
            return Convert.ToString(a, CultureInfo.InvariantCulture);
        }

        [SqliteFunction(Name = "__pad", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Pad : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull) return null;
                string s = ToText(args[0]);
                int n = Convert.ToInt32(args[1]);
                return s.Length < n ? s.PadRight(n) : s;
            }
        }

        [SqliteFunction(Name = "__newid", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class NewId : SqliteFunction
        {
            public override object Invoke(object[] args) { return Guid.NewGuid().ToString().ToUpperInvariant(); }
        }

        [SqliteFunction(Name = "__space", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Space : SqliteFunction
        {
            /// <summary>
            /// A negative count gives an empty string here, where SQL Server's SPACE returns NULL.
            /// </summary>
            public override object Invoke(object[] args) { return args[0] == null || args[0] is DBNull ? null : new string(' ', Math.Max(0, Convert.ToInt32(args[0]))); }
        }

        [SqliteFunction(Name = "__replicate", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Replicate : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull || args[1] == null || args[1] is DBNull) return null;
                var sb = new StringBuilder();
                // A negative count gives an empty string here, where SQL Server's REPLICATE
                // returns NULL.
                for (int i = 0; i < Convert.ToInt32(args[1]); i++) sb.Append(ToText(args[0]));
                return sb.ToString();
            }
        }

        [SqliteFunction(Name = "__isnumeric", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class IsNumeric : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull) return 0L;
                if (!(args[0] is string)) return 1L;
                // Strings such as '$' or '1,000' fail this parse and give 0, where SQL Server's
                // ISNUMERIC returns 1. Strings such as 'NaN' or 'Infinity' may parse here and give
                // 1, where SQL Server returns 0.
                return double.TryParse(((string)args[0]).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out double d) ? 1L : 0L;
            }
        }

        [SqliteFunction(Name = "__isdate", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class IsDate : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (!(args[0] is string)) return 0L;
                return SqlType.TryParseDate((string)args[0], out DateTime d) ? 1L : 0L;
            }
        }

        [SqliteFunction(Name = "__math", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class MathFn : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args.Length < 2 || args[1] == null || args[1] is DBNull) return null;
                double x = Convert.ToDouble(args[1], CultureInfo.InvariantCulture);
                bool isLong = args[1] is long;
                switch ((string)args[0])
                {
                    case "FLOOR": return isLong ? args[1] : (object)Math.Floor(x);
                    case "CEILING": return isLong ? args[1] : (object)Math.Ceiling(x);
                    // A negative argument gives NaN here, where SQL Server raises an invalid
                    // floating point operation error.
                    case "SQRT": return Math.Sqrt(x);
                    case "SIGN": return (long)Math.Sign(x);
                    case "POWER": return Math.Pow(x, Convert.ToDouble(args[2], CultureInfo.InvariantCulture));
                    default: return null;
                }
            }
        }

        [SqliteFunction(Name = "__objname", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class ObjName : SqliteFunction
        {
            public override object Invoke(object[] args)
            {
                if (args[0] == null || args[0] is DBNull) return null;
                string s = Convert.ToString(args[0]).Trim();
                int dot = s.LastIndexOf('.');
                if (dot >= 0) s = s.Substring(dot + 1);
                return s.Trim('[', ']', '"', ' ');
            }
        }
    }
}
