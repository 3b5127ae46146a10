// Stands in for Microsoft SQL Server: translates one T-SQL statement (SELECT, INSERT, UPDATE, DELETE,
// expressions) into SQLite SQL, keeping SQL Server's typing: values stored into a column and text
// compared with a numeric, BIT or DATETIME column are converted by the column's declared type.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Rewrites one T-SQL statement's token list into SQLite text by giving each token a prefix,
    /// replacement text and suffix, then joining the non-empty results with spaces. Run fills these
    /// in a fixed order: tables, default token text, function renames, TOP, the INSERT, UPDATE,
    /// DELETE or SELECT specifics, then comparison conversions and '+' concatenation, so later
    /// passes wrap text that earlier ones set. Column types come from the engine's table schemas,
    /// held in TableSchema and ColDef, and Translation carries back the SQL, parameter names,
    /// select items, tables and target.
    /// </summary>
    internal class ColDef
    {
        public string Name;
        public SqlType Type;
        public bool Identity, PK, NotNull;
        public string PkName;
        public string Default;
    }

    internal class TableSchema
    {
        public string Name;
        public List<ColDef> Cols = new List<ColDef>();
        public ColDef Find(string n) { return Cols.FirstOrDefault(c => string.Equals(c.Name, n, StringComparison.OrdinalIgnoreCase)); }
        public ColDef IdentityCol { get { return Cols.FirstOrDefault(c => c.Identity); } }
    }

    internal class TableRef { public string Name; public string Alias; public TableSchema Schema; public int Tok; }

    internal class SelectItem
    {
        public int Start, End;
        public bool Star;
        public string StarQualifier;
        public SqlType Hint;
        public ColDef Column;
        public bool IsExpression;
        public string Alias;
    }

    internal class Translation
    {
        public string Sql;
        public List<string> Params = new List<string>();
        public List<SelectItem> Items;
        public List<TableRef> Tables;
        public TableSchema Target;
        public int AssignCount;
        public List<ColDef> Returning;
    }

    internal class SqlTranslator
    {
        static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT","FROM","WHERE","AND","OR","NOT","NULL","IS","IN","LIKE","BETWEEN","AS","ON","JOIN","INNER","LEFT","RIGHT","FULL","OUTER","CROSS",
            "ORDER","BY","GROUP","HAVING","ASC","DESC","DISTINCT","UNION","ALL","INSERT","INTO","VALUES","UPDATE","SET","DELETE","CASE","WHEN","THEN",
            "ELSE","END","EXISTS","TOP","ESCAPE","DEFAULT","EXCEPT","INTERSECT","ANY","SOME","PERCENT","TIES","WITH","OFFSET","ROWS","ROW","FETCH","NEXT","ONLY","COLLATE","OVER","PARTITION"
        };
        static readonly HashSet<string> AliasStop = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "WHERE","ON","JOIN","INNER","LEFT","RIGHT","FULL","CROSS","OUTER","ORDER","GROUP","HAVING","SET","VALUES","WITH","UNION","SELECT","DEFAULT",
            "OUTPUT","EXCEPT","INTERSECT","OPTION","FROM","INTO","AS","USING","WHEN","THEN","ELSE","END","AND","OR","NOT","IS","IN","LIKE","EXEC","EXECUTE"
        };
        static readonly HashSet<string> StringFns = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "RTRIM","LTRIM","UPPER","LOWER","SUBSTRING","REPLACE","LEFT","RIGHT","SPACE","REPLICATE","CONCAT","STR","CHAR","NCHAR","QUOTENAME","REVERSE","STUFF","TRIM","DB_NAME","NEWID","FORMAT"
        };

        readonly Engine e;
        readonly List<Tok> t;
        readonly string[] pre, txt, suf;
        readonly bool[] assign;
        readonly List<TableRef> tables = new List<TableRef>();
        readonly Translation result = new Translation();

        SqlTranslator(Engine e, List<Tok> toks)
        {
            this.e = e;
            t = toks;
            pre = new string[t.Count]; txt = new string[t.Count]; suf = new string[t.Count];
            assign = new bool[t.Count];
            for (int i = 0; i < t.Count; i++) { pre[i] = ""; suf[i] = ""; }
        }

        public static Translation Translate(Engine e, List<Tok> toks)
        {
            var tr = new SqlTranslator(e, toks);
            tr.Run();
            return tr.result;
        }

        Tok At(int i) { return i >= 0 && i < t.Count ? t[i] : null; }

        int Match(int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].K == TK.LParen) d++;
                else if (t[i].K == TK.RParen) { d--; if (d == 0) return i; }
            }
            return t.Count - 1;
        }

        int MatchBack(int close)
        {
            int d = 0;
            for (int i = close; i >= 0; i--)
            {
                if (t[i].K == TK.RParen) d++;
                else if (t[i].K == TK.LParen) { d--; if (d == 0) return i; }
            }
            return 0;
        }

        static string Quote(string name) { return "`" + name.Replace("`", "``") + "`"; }
        static string Lit(string s) { return "'" + s.Replace("'", "''") + "'"; }

        void Run()
        {
            FindTables();
            for (int i = 0; i < t.Count; i++) if (txt[i] == null) txt[i] = Default(i);
            Functions();
            Top();
            string kw = t.Count > 0 ? t[0].Up : "";
            if (kw == "INSERT") Insert();
            else if (kw == "UPDATE") Update();
            else if (kw == "DELETE")
            {
                int f = 1;
                while (f < t.Count && txt[f] == "") f++;
                if (f < t.Count && !t[f].Is("FROM")) pre[f] = "FROM " + pre[f];
                if (tables.Count > 0) result.Target = tables[0].Schema;
                if (limitForDml != null && tables.Count > 0) LimitDml(tables[0]);
            }
            else if (kw == "SELECT") result.Items = Items(0);
            Comparisons();
            Concats();
            result.Tables = tables;
            var sb = new StringBuilder();
            for (int i = 0; i < t.Count; i++)
            {
                string s = pre[i] + txt[i] + suf[i];
                if (s.Length == 0) continue;
                if (sb.Length > 0) sb.Append(' ');
                sb.Append(s);
            }
            result.Sql = sb.ToString();
        }

        // ---------- tables ----------
        void FindTables()
        {
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                if (k.K != TK.Ident) continue;
                string u = k.Up;
                bool isRef = u == "FROM" || u == "JOIN" || (u == "INTO" && i > 0 && t[i - 1].Is("INSERT")) || (u == "UPDATE" && i == 0)
                             || (u == "INSERT" && i == 0 && At(1) != null && !At(1).Is("INTO"))
                             || (u == "DELETE" && i == 0 && At(1) != null && !At(1).Is("FROM"));
                if (!isRef) continue;
                int p = i + 1;
                if (i == 0 && (u == "UPDATE" || u == "DELETE") && At(p) != null && At(p).Is("TOP"))
                {
                    p += At(p + 1) != null && At(p + 1).K == TK.LParen ? Match(p + 1) - p + 1 : 2;
                    if (At(p) != null && At(p).Is("PERCENT")) p++;
                    if (u == "DELETE" && At(p) != null && At(p).Is("FROM")) continue;
                }
                while (true)
                {
                    if (At(p) == null || !(At(p).IsName)) break;
                    int next = TableName(p);
                    if (u != "FROM") break;
                    if (At(next) != null && At(next).K == TK.Comma) { p = next + 1; continue; }
                    break;
                }
            }
        }

        /// <summary>Parses [db.][schema.]name [AS alias] [WITH (hints)] at p; returns the index after.</summary>
        int TableName(int p)
        {
            int last = p;
            var parts = new List<int> { p };
            while (At(last + 1) != null && At(last + 1).K == TK.Dot)
            {
                if (At(last + 2) != null && At(last + 2).K == TK.Dot) { last += 1; continue; }
                if (At(last + 2) == null || !At(last + 2).IsName) break;
                last += 2;
                parts.Add(last);
            }
            for (int i = p; i < last; i++) txt[i] = "";
            string name = t[last].T;
            string schema = parts.Count > 1 ? t[parts[parts.Count - 2]].T : null;
            var tr = new TableRef { Name = name, Tok = last };
            string special = schema == null ? null : SpecialTable(schema, name);
            if (special != null) txt[last] = special;
            else
            {
                if (schema != null && schema.Equals("sys", StringComparison.OrdinalIgnoreCase)) txt[last] = (string.Equals(e.Database, "master", StringComparison.OrdinalIgnoreCase) ? "main." : "sys.") + Quote(name);
                else
                {
                    txt[last] = Quote(name);
                    tr.Schema = e.GetTable(name);
                }
            }
            int q = last + 1;
            if (At(q) != null && At(q).Is("AS") && At(q + 1) != null && At(q + 1).IsName) { tr.Alias = At(q + 1).T; txt[q] = "AS"; txt[q + 1] = Quote(tr.Alias); q += 2; }
            else if (At(q) != null && At(q).IsName && !(At(q).K == TK.Ident && (AliasStop.Contains(At(q).T) || Keywords.Contains(At(q).T))) && !(At(q + 1) != null && At(q + 1).K == TK.LParen && At(q).K == TK.Ident))
            { tr.Alias = At(q).T; txt[q] = Quote(tr.Alias); q++; }
            // Table hints such as WITH (NOLOCK) are dropped without effect, whereas SQL Server
            // applies them to locking and index choice.
            if (At(q) != null && At(q).Is("WITH") && At(q + 1) != null && At(q + 1).K == TK.LParen)
            {
                int m = Match(q + 1);
                for (int i = q; i <= m; i++) txt[i] = "";
                q = m + 1;
            }
            tables.Add(tr);
            return q;
        }

        string SpecialTable(string schema, string name)
        {
            string s = schema.ToUpperInvariant(), n = name.ToUpperInvariant();
            const string userTables = "type='table' AND name NOT LIKE '\\_\\_%' ESCAPE '\\' AND name NOT LIKE 'sqlite%'";
            // INFORMATION_SCHEMA.TABLES here lists only user tables, always with schema dbo and
            // type BASE TABLE, while SQL Server's view also lists views, with TABLE_TYPE 'VIEW',
            // and reports each table's real schema.
            if (s == "INFORMATION_SCHEMA" && n == "TABLES")
                return "(SELECT " + Lit(e.Database) + " AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name COLLATE CIRT AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM main.sqlite_master WHERE " + userTables + ")";
            if (s == "INFORMATION_SCHEMA" && n == "COLUMNS")
                return "(SELECT " + Lit(e.Database) + " AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, tbl COLLATE CIRT AS TABLE_NAME, col COLLATE CIRT AS COLUMN_NAME, ord AS ORDINAL_POSITION, " +
                       "lower(substr(type, 1, instr(type || '(', '(') - 1)) AS DATA_TYPE, CASE WHEN instr(type, '(') > 0 THEN CAST(substr(type, instr(type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH, " +
                       "CASE nn WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE FROM main.__columns)";
            // sys.objects here holds only user tables and procedures, with object_id built from
            // SQLite row ids, while SQL Server's sys.objects also lists views, constraints and
            // other schema-scoped objects.
            if (s == "SYS" && (n == "TABLES" || n == "OBJECTS" || n == "PROCEDURES"))
            {
                string tablesPart = "SELECT name COLLATE CIRT AS name, rowid AS object_id, 'U' AS type, 'USER_TABLE' AS type_desc FROM main.sqlite_master WHERE " + userTables;
                string procsPart = "SELECT name COLLATE CIRT AS name, rowid + 1000000 AS object_id, 'P' AS type, 'SQL_STORED_PROCEDURE' AS type_desc FROM main.__procs";
                return "(" + (n == "TABLES" ? tablesPart : n == "PROCEDURES" ? procsPart : tablesPart + " UNION ALL " + procsPart) + ")";
            }
            // Only name, object_id and column_id are given, while SQL Server's sys.columns has
            // many more columns, such as system_type_id and is_nullable.
            if (s == "SYS" && n == "COLUMNS")
                return "(SELECT c.col COLLATE CIRT AS name, m.rowid AS object_id, c.ord AS column_id FROM main.__columns c JOIN main.sqlite_master m ON m.name = c.tbl COLLATE NOCASE)";
            return null;
        }

        ColDef Column(int i, out TableRef owner)
        {
            owner = null;
            var k = At(i);
            if (k == null || !k.IsName) return null;
            if (k.K == TK.Ident && Keywords.Contains(k.T)) return null;
            if (At(i + 1) != null && (At(i + 1).K == TK.LParen || At(i + 1).K == TK.Dot)) return null;
            if (At(i - 1) != null && At(i - 1).K == TK.Dot)
            {
                var q = At(i - 2);
                if (q == null) return null;
                foreach (var tr in tables)
                    if (tr.Schema != null && (string.Equals(tr.Alias, q.T, StringComparison.OrdinalIgnoreCase) || (tr.Alias == null || true) && string.Equals(tr.Name, q.T, StringComparison.OrdinalIgnoreCase)))
                    { owner = tr; return tr.Schema.Find(k.T); }
                return null;
            }
            foreach (var tr in tables)
            {
                if (tr.Schema == null) continue;
                var c = tr.Schema.Find(k.T);
                if (c != null) { owner = tr; return c; }
            }
            return null;
        }

        ColDef Column(int i) { TableRef o; return Column(i, out o); }

        // ---------- tokens ----------
        string Default(int i)
        {
            var k = t[i];
            switch (k.K)
            {
                case TK.Ident:
                    if (At(i + 1) != null && At(i + 1).K == TK.LParen) return k.T;
                    if (k.Is("CURRENT_TIMESTAMP")) return "__getdate()";
                    // A COLLATE clause is removed together with its collation name, so the named
                    // collation has no effect, unlike SQL Server, which applies it to the
                    // expression.
                    if (k.Is("COLLATE") && At(i + 1) != null) { txt[i + 1] = ""; return ""; }
                    if (Keywords.Contains(k.T)) return k.Up;
                    if (At(i + 1) != null && At(i + 1).K == TK.Dot && k.Is("dbo")) { txt[i + 1] = ""; return ""; }
                    return Quote(k.T);
                case TK.QIdent:
                    if (At(i + 1) != null && At(i + 1).K == TK.Dot && string.Equals(k.T, "dbo", StringComparison.OrdinalIgnoreCase)) { txt[i + 1] = ""; return ""; }
                    return Quote(k.T);
                case TK.Var: return Param(k.T);
                case TK.SysVar:
                    switch (k.Up)
                    {
                        case "@@IDENTITY": return Param("@__identity");
                        case "@@ROWCOUNT": return Param("@__rowcount");
                        case "@@TRANCOUNT": return Param("@__trancount");
                        case "@@VERSION": return Param("@__version");
                        case "@@SERVERNAME": return Param("@__servername");
                        case "@@SPID": return Param("@__spid");
                        // @@ERROR is always 0 here, while SQL Server gives the error number of the
                        // last statement; any @@ name not listed, such as @@FETCH_STATUS or
                        // @@NESTLEVEL, gives NULL rather than its SQL Server value.
                        case "@@ERROR": return "0";
                        default: return "NULL";
                    }
                case TK.Str: case TK.NStr: return Lit(k.T);
                case TK.Hex: return "X'" + (k.T.Length % 2 == 1 ? "0" : "") + k.T + "'";
                case TK.Semi: return "";
                case TK.Op:
                    if (k.T == "==") return "=";
                    if (k.T == "!<") return ">=";
                    if (k.T == "!>") return "<=";
                    return k.T;
                default: return k.T;
            }
        }

        string Param(string name)
        {
            string n = name.ToLowerInvariant();
            if (!n.StartsWith("@__")) e.CheckVariable(name);
            if (!result.Params.Contains(n)) result.Params.Add(n);
            return n;
        }

        void Functions()
        {
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                if (k.K != TK.Ident || At(i + 1) == null || At(i + 1).K != TK.LParen) continue;
                int close = Match(i + 1);
                switch (k.Up)
                {
                    case "ISNULL": txt[i] = "ifnull"; break;
                    case "SUBSTRING": txt[i] = "substr"; break;
                    case "LEN": txt[i] = "__len"; break;
                    case "DATALENGTH": txt[i] = "length"; break;
                    case "CHARINDEX": txt[i] = "__charindex"; break;
                    case "LEFT": txt[i] = "__left"; break;
                    case "RIGHT": txt[i] = "__right"; break;
                    case "GETDATE": case "SYSDATETIME": case "CURRENT_TIMESTAMP": txt[i] = "__getdate"; break;
                    case "GETUTCDATE": case "SYSUTCDATETIME": txt[i] = "__getutcdate"; break;
                    case "NEWID": txt[i] = "__newid"; break;
                    case "CONCAT": txt[i] = "__concat"; break;
                    case "SPACE": txt[i] = "__space"; break;
                    case "REPLICATE": txt[i] = "__replicate"; break;
                    case "ISNUMERIC": txt[i] = "__isnumeric"; break;
                    case "ISDATE": txt[i] = "__isdate"; break;
                    case "COUNT_BIG": txt[i] = "count"; break;
                    case "IIF": txt[i] = "iif"; break;
                    case "FLOOR": case "CEILING": case "SQRT": case "SIGN": case "POWER":
                        txt[i] = "__math"; suf[i + 1] += Lit(k.Up) + ","; break;
                    case "YEAR": case "MONTH": case "DAY":
                        txt[i] = "__datepart"; suf[i + 1] += Lit(k.Up.ToLowerInvariant()) + ","; break;
                    case "DATEADD": case "DATEDIFF": case "DATEPART": case "DATENAME":
                        txt[i] = k.Is("DATENAME") ? "__datepart" : "__" + k.T.ToLowerInvariant();
                        if (At(i + 2) != null && At(i + 2).IsName) txt[i + 2] = Lit(At(i + 2).T);
                        break;
                    // DB_NAME ignores any database id argument and gives the current database,
                    // while SQL Server's DB_NAME(id) names the database with that id.
                    case "DB_NAME": txt[i] = Lit(e.Database); for (int j = i + 1; j <= close; j++) txt[j] = ""; break;
                    // SCOPE_IDENTITY reads the same value as @@IDENTITY, whereas in SQL Server
                    // SCOPE_IDENTITY leaves out identity values made by triggers and other scopes.
                    case "SCOPE_IDENTITY": txt[i] = Param("@__identity"); for (int j = i + 1; j <= close; j++) txt[j] = ""; break;
                    // The user names are fixed: USER_NAME and CURRENT_USER always give 'dbo' and
                    // SUSER_SNAME and SUSER_NAME always 'sa', with any argument dropped, unlike
                    // SQL Server, which reports the actual user or login.
                    case "USER_NAME": case "CURRENT_USER": txt[i] = "'dbo'"; for (int j = i + 1; j <= close; j++) txt[j] = ""; break;
                    case "SUSER_SNAME": case "SUSER_NAME": txt[i] = "'sa'"; for (int j = i + 1; j <= close; j++) txt[j] = ""; break;
                    case "IDENT_CURRENT":
                        txt[i] = "(SELECT seq FROM main.sqlite_sequence WHERE name = __objname";
                        suf[close] += " COLLATE NOCASE)";
                        break;
                    case "OBJECT_ID":
                        {
                            // OBJECT_ID yields 1 when the name exists and NULL otherwise, not the
                            // object's id, and any object-type argument is removed, so a name of
                            // any kind matches; SQL Server returns the id and filters by the type
                            // given.
                            txt[i] = "(SELECT 1 FROM (SELECT name FROM main.sqlite_master WHERE type IN ('table','view') UNION ALL SELECT name FROM main.__procs) WHERE name = __objname";
                            int comma = -1, d = 0;
                            for (int j = i + 1; j < close; j++)
                            {
                                if (t[j].K == TK.LParen) d++; else if (t[j].K == TK.RParen) d--;
                                else if (d == 1 && t[j].K == TK.Comma) { comma = j; break; }
                            }
                            if (comma > 0) for (int j = comma; j < close; j++) txt[j] = "";
                            suf[close] += " COLLATE NOCASE LIMIT 1)";
                        }
                        break;
                    case "CONVERT":
                        {
                            int j = i + 2;
                            int typeEnd = j;
                            if (At(j + 1) != null && At(j + 1).K == TK.LParen) typeEnd = Match(j + 1);
                            string type = TypeText(j, typeEnd);
                            txt[i] = "__convert";
                            for (int x = j; x <= typeEnd; x++) txt[x] = "";
                            txt[j] = Lit(type);
                        }
                        break;
                    case "CAST":
                        {
                            int d = 0, asAt = -1;
                            for (int j = i + 1; j < close; j++)
                            {
                                if (t[j].K == TK.LParen) d++; else if (t[j].K == TK.RParen) d--;
                                else if (d == 1 && t[j].Is("AS")) asAt = j;
                            }
                            if (asAt < 0) break;
                            string type = TypeText(asAt + 1, close - 1);
                            txt[i] = "__convert";
                            pre[i + 2] = Lit(type) + ", " + pre[i + 2];
                            for (int j = asAt; j < close; j++) txt[j] = "";
                        }
                        break;
                }
            }
        }

        string TypeText(int from, int to)
        {
            var sb = new StringBuilder();
            for (int i = from; i <= to; i++) sb.Append(t[i].T);
            return sb.ToString().ToUpperInvariant();
        }

        // ---------- TOP ----------
        void Top()
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("SELECT") && !(i == 0 && (t[i].Is("UPDATE") || t[i].Is("DELETE")))) continue;
                int p = i + 1;
                if (At(p) != null && (At(p).Is("DISTINCT") || At(p).Is("ALL"))) p++;
                if (At(p) == null || !At(p).Is("TOP")) continue;
                string n;
                int endTop;
                if (At(p + 1) != null && At(p + 1).K == TK.LParen)
                {
                    endTop = Match(p + 1);
                    var sb = new StringBuilder();
                    for (int j = p + 2; j < endTop; j++) sb.Append(txt[j]).Append(' ');
                    n = sb.ToString().Trim();
                }
                else { endTop = p + 1; n = txt[p + 1]; }
                for (int j = p; j <= endTop; j++) txt[j] = "";
                // PERCENT is dropped, so TOP (10) PERCENT returns 10 rows rather than 10 percent
                // of the rows as in SQL Server; WITH TIES is likewise dropped, so rows tied with
                // the last one are not added.
                if (At(endTop + 1) != null && At(endTop + 1).Is("PERCENT")) { txt[endTop + 1] = ""; endTop++; }
                if (At(endTop + 1) != null && At(endTop + 1).Is("WITH") && At(endTop + 2) != null && At(endTop + 2).Is("TIES")) { txt[endTop + 1] = ""; txt[endTop + 2] = ""; }
                if (!t[i].Is("SELECT")) { result.Sql = null; limitForDml = n; continue; }
                int d = 0, last = t.Count - 1;
                for (int j = i + 1; j < t.Count; j++)
                {
                    if (t[j].K == TK.LParen) d++;
                    else if (t[j].K == TK.RParen) { d--; if (d < 0) { last = j - 1; break; } }
                }
                while (last > i && t[last].K == TK.Semi) last--;
                suf[last] += " LIMIT " + n;
            }
        }

        string limitForDml;

        // ---------- select list ----------
        List<SelectItem> Items(int selectAt)
        {
            var items = new List<SelectItem>();
            int p = selectAt + 1;
            if (At(p) != null && (At(p).Is("DISTINCT") || At(p).Is("ALL"))) p++;
            if (At(p) != null && At(p).Is("TOP"))
            {
                p += At(p + 1) != null && At(p + 1).K == TK.LParen ? Match(p + 1) - p + 1 : 2;
                if (At(p) != null && At(p).Is("PERCENT")) p++;
            }
            int d = 0, start = p;
            int end = t.Count;
            for (int j = p; j < t.Count; j++)
            {
                if (t[j].K == TK.LParen) d++;
                else if (t[j].K == TK.RParen) d--;
                if (d == 0 && (t[j].Is("FROM") || t[j].Is("INTO") || t[j].Is("WHERE") || t[j].Is("ORDER") || t[j].Is("GROUP") || t[j].Is("UNION") || t[j].K == TK.Semi || t[j].Is("HAVING"))) { end = j; break; }
                if (d < 0) { end = j; break; }
            }
            d = 0;
            for (int j = p; j <= end; j++)
            {
                if (j < end && t[j].K == TK.LParen) d++;
                else if (j < end && t[j].K == TK.RParen) d--;
                if (j == end || (d == 0 && t[j].K == TK.Comma))
                {
                    if (j > start) items.Add(Item(start, j - 1));
                    start = j + 1;
                }
            }
            return items;
        }

        SelectItem Item(int s, int en)
        {
            var it = new SelectItem { Start = s, End = en };
            if (t[en].IsOp("*") && (s == en || (en - s == 2 && t[s + 1].K == TK.Dot)))
            {
                it.Star = true;
                if (en - s == 2) it.StarQualifier = t[s].T;
                return it;
            }
            // alias
            if (en - s >= 2 && t[en - 1].Is("AS") && (t[en].IsName || t[en].K == TK.Str)) { it.Alias = t[en].T; if (t[en].K == TK.Str) txt[en] = Quote(t[en].T); en -= 2; }
            else if (en - s >= 2 && (t[s].IsName || t[s].K == TK.Str) && t[s + 1].IsOp("=") && t[s].K != TK.Var)
            {
                it.Alias = t[s].T; txt[s] = ""; txt[s + 1] = ""; suf[en] += " AS " + Quote(it.Alias); s += 2;
            }
            else if (en > s && (t[en].IsName || t[en].K == TK.Str) && !(t[en].K == TK.Ident && Keywords.Contains(t[en].T)) &&
                     (t[en - 1].K == TK.RParen || t[en - 1].IsName || t[en - 1].K == TK.Num || t[en - 1].K == TK.Str || t[en - 1].K == TK.SysVar || t[en - 1].K == TK.Var) && t[en - 1].K != TK.Dot)
            {
                it.Alias = t[en].T; txt[en] = "AS " + Quote(t[en].T); en -= 1;
            }
            it.Start = s; it.End = en;
            // single column
            if (en == s || (en - s == 2 && t[s + 1].K == TK.Dot))
            {
                var c = Column(en);
                if (c != null) { it.Column = c; it.Hint = c.Type; return it; }
            }
            it.IsExpression = true;
            it.Hint = Hint(s, en);
            return it;
        }

        SqlType Hint(int s, int en)
        {
            var k = t[s];
            if (s == en)
            {
                switch (k.K)
                {
                    case TK.Str: return SqlType.Parse("VARCHAR(" + Math.Max(1, k.T.Length) + ")");
                    case TK.NStr: return SqlType.Parse("NVARCHAR(" + Math.Max(1, k.T.Length) + ")");
                    case TK.Num: return k.T.Contains(".") ? SqlType.Parse("DECIMAL(38," + (k.T.Length - k.T.IndexOf('.') - 1) + ")") : (long.TryParse(k.T, out long l) && l <= int.MaxValue ? SqlType.Parse("INT") : SqlType.Parse("BIGINT"));
                    case TK.Var: return e.VariableType(k.T);
                    case TK.SysVar:
                        if (k.Is("@@IDENTITY")) return SqlType.Parse("DECIMAL(38,0)");
                        if (k.Is("@@VERSION") || k.Is("@@SERVERNAME")) return SqlType.Parse("NVARCHAR(256)");
                        return SqlType.Parse("INT");
                }
                return null;
            }
            if (k.K == TK.Ident && At(s + 1) != null && At(s + 1).K == TK.LParen && Match(s + 1) == en)
            {
                switch (k.Up)
                {
                    case "COUNT": return SqlType.Parse("INT");
                    case "COUNT_BIG": return SqlType.Parse("BIGINT");
                    case "MAX": case "MIN": case "SUM": case "AVG": case "ISNULL": case "COALESCE":
                        {
                            int a = s + 2;
                            if (At(a) != null && At(a).Is("DISTINCT")) a++;
                            int aEnd = a;
                            if (At(a + 1) != null && At(a + 1).K == TK.Dot) aEnd = a + 2;
                            var c = Column(aEnd);
                            if (c != null && (At(aEnd + 1) == null || At(aEnd + 1).K == TK.RParen || At(aEnd + 1).K == TK.Comma))
                            {
                                if (k.Is("SUM") && (c.Type.Name == "TINYINT" || c.Type.Name == "SMALLINT" || c.Type.Name == "BIT")) return SqlType.Parse("INT");
                                return c.Type;
                            }
                            if (k.Is("ISNULL") || k.Is("COALESCE")) return Hint(a, FindArgEnd(a));
                            return null;
                        }
                    case "GETDATE": case "GETUTCDATE": case "DATEADD": case "SYSDATETIME": return SqlType.Parse("DATETIME");
                    case "DATEDIFF": case "DATEPART": case "YEAR": case "MONTH": case "DAY": case "LEN": case "CHARINDEX": case "DATALENGTH": case "ISNUMERIC": case "ISDATE":
                        return SqlType.Parse("INT");
                    case "SCOPE_IDENTITY": case "IDENT_CURRENT": return SqlType.Parse("DECIMAL(38,0)");
                    case "OBJECT_ID": return SqlType.Parse("INT");
                    case "CONVERT":
                        {
                            int j = s + 2; int te = j;
                            if (At(j + 1) != null && At(j + 1).K == TK.LParen) te = Match(j + 1);
                            return SqlType.Parse(TypeText(j, te));
                        }
                    case "CAST":
                        {
                            int d = 0;
                            for (int j = s + 1; j < en; j++)
                            {
                                if (t[j].K == TK.LParen) d++; else if (t[j].K == TK.RParen) d--;
                                else if (d == 1 && t[j].Is("AS")) return SqlType.Parse(TypeText(j + 1, en - 1));
                            }
                            return null;
                        }
                }
                if (StringFns.Contains(k.T)) return SqlType.Parse("VARCHAR(8000)");
            }
            return null;
        }

        int FindArgEnd(int a)
        {
            int d = 0;
            for (int j = a; j < t.Count; j++)
            {
                if (t[j].K == TK.LParen) d++;
                else if (t[j].K == TK.RParen) { if (d == 0) return j - 1; d--; }
                else if (t[j].K == TK.Comma && d == 0) return j - 1;
            }
            return t.Count - 1;
        }

        // ---------- INSERT / UPDATE ----------
        void Wrap(int s, int en, ColDef c)
        {
            pre[s] = "__cv(" + Lit(c.Type.ToString()) + ", " + pre[s];
            suf[en] = suf[en] + ", " + Lit(c.Name) + ")";
        }

        void Insert()
        {
            if (tables.Count == 0) return;
            var tr = tables[0];
            if (!At(1).Is("INTO")) pre[1] = "INTO " + pre[1];
            if (tr.Schema == null) throw new SqlServerError(208, 16, "Invalid object name '" + tr.Name + "'.");
            result.Target = tr.Schema;
            int p = tr.Tok + 1;
            var cols = new List<ColDef>();
            if (At(p) != null && At(p).K == TK.LParen)
            {
                int close = Match(p);
                for (int j = p + 1; j < close; j++)
                {
                    if (!t[j].IsName) continue;
                    if (At(j + 1) != null && At(j + 1).K == TK.Dot) { txt[j] = ""; txt[j + 1] = ""; continue; }
                    var c = tr.Schema.Find(t[j].T);
                    if (c == null) throw new SqlServerError(207, 16, "Invalid column name '" + t[j].T + "'.");
                    // This check ignores SET IDENTITY_INSERT, so the error comes even where SQL
                    // Server would accept the value with IDENTITY_INSERT ON.
                    if (c.Identity) throw new SqlServerError(544, 16, "Cannot insert explicit value for identity column in table '" + tr.Schema.Name + "' when IDENTITY_INSERT is set to OFF.");
                    cols.Add(c);
                }
                p = close + 1;
            }
            else
            {
                cols = tr.Schema.Cols.Where(c => !c.Identity).ToList();
                if (At(p) != null && !At(p).Is("DEFAULT"))
                    suf[tr.Tok] += " (" + string.Join(", ", cols.Select(c => Quote(c.Name))) + ")";
            }
            if (At(p) != null && At(p).Is("OUTPUT"))
            {
                // OUTPUT INSERTED.col [AS alias], ... becomes SQLite's RETURNING
                result.Returning = new List<ColDef>();
                var parts = new List<string>();
                int q = p;
                for (; q < t.Count && !(t[q].Is("VALUES") || t[q].Is("SELECT") || t[q].Is("DEFAULT")); q++)
                {
                    if (t[q].IsOp("*") || (t[q].IsName && q > 0 && t[q - 1].K == TK.Dot))
                    {
                        var cs = t[q].IsOp("*") ? tr.Schema.Cols : new List<ColDef> { tr.Schema.Find(t[q].T) };
                        foreach (var c in cs)
                        {
                            if (c == null) throw new SqlServerError(207, 16, "Invalid column name '" + t[q].T + "'.");
                            string alias = At(q + 1) != null && At(q + 1).Is("AS") && At(q + 2) != null ? At(q + 2).T : c.Name;
                            result.Returning.Add(new ColDef { Name = alias, Type = c.Type, Identity = c.Identity, PK = c.PK, NotNull = c.NotNull });
                            parts.Add(Quote(c.Name) + " AS " + Quote(alias));
                        }
                    }
                    txt[q] = "";
                }
                int last = t.Count - 1;
                while (last > 0 && t[last].K == TK.Semi) last--;
                suf[last] += " RETURNING " + string.Join(", ", parts);
                p = q;
            }
            if (At(p) != null && At(p).Is("VALUES"))
            {
                int q = p + 1;
                while (At(q) != null && At(q).K == TK.LParen)
                {
                    int close = Match(q);
                    var vals = new List<Tuple<int, int>>();
                    int d = 0, start = q + 1;
                    for (int j = q + 1; j <= close; j++)
                    {
                        if (j < close && t[j].K == TK.LParen) d++;
                        else if (j < close && t[j].K == TK.RParen) d--;
                        if (j == close || (d == 0 && t[j].K == TK.Comma)) { vals.Add(Tuple.Create(start, j - 1)); start = j + 1; }
                    }
                    if (vals.Count > cols.Count) throw new SqlServerError(110, 15, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.");
                    if (vals.Count < cols.Count) throw new SqlServerError(109, 15, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.");
                    for (int v = 0; v < vals.Count; v++)
                        if (vals[v].Item2 >= vals[v].Item1 && !(vals[v].Item1 == vals[v].Item2 && t[vals[v].Item1].Is("DEFAULT")))
                            Wrap(vals[v].Item1, vals[v].Item2, cols[v]);
                    q = close + 1;
                    if (At(q) != null && At(q).K == TK.Comma) q++;
                }
            }
            else if (At(p) != null && At(p).Is("SELECT"))
            {
                var items = Items(p);
                // When the SELECT list and the column list differ in count, no error is raised
                // here and no value is converted, while SQL Server rejects such an INSERT.
                if (items.Count == cols.Count && !items.Any(x => x.Star))
                    for (int v = 0; v < items.Count; v++) Wrap(items[v].Start, items[v].End, cols[v]);
            }
        }

        void Update()
        {
            if (tables.Count == 0) return;
            var tr = tables[0];
            if (tr.Schema == null) throw new SqlServerError(208, 16, "Invalid object name '" + tr.Name + "'.");
            result.Target = tr.Schema;
            int setAt = -1;
            for (int j = 1; j < t.Count; j++) if (t[j].Is("SET")) { setAt = j; break; }
            if (setAt < 0) return;
            // an alias after UPDATE (UPDATE x SET ... FROM T x) is not supported by SQLite: keep the table
            int d = 0, start = setAt + 1;
            for (int j = setAt + 1; j <= t.Count; j++)
            {
                bool stop = j == t.Count || (d == 0 && (t[j].Is("WHERE") || t[j].Is("FROM") || t[j].Is("OUTPUT") || t[j].Is("OPTION") || t[j].K == TK.Semi));
                if (j < t.Count && t[j].K == TK.LParen) d++;
                else if (j < t.Count && t[j].K == TK.RParen) d--;
                if (stop || (d == 0 && t[j].K == TK.Comma))
                {
                    // item: col = expr
                    int eq = -1;
                    for (int x = start; x < j; x++) if (t[x].IsOp("=") || t[x].IsOp("+=") || t[x].IsOp("-=")) { eq = x; break; }
                    if (eq > start)
                    {
                        assign[eq] = true;
                        int colTok = eq - 1;
                        for (int x = start; x < colTok; x++) txt[x] = "";
                        if (t[colTok].K == TK.Var) { result.AssignCount++; }
                        else
                        {
                            var c = tr.Schema.Find(t[colTok].T);
                            if (c == null) throw new SqlServerError(207, 16, "Invalid column name '" + t[colTok].T + "'.");
                            if (c.Identity) throw new SqlServerError(8102, 16, "Cannot update identity column '" + c.Name + "'.");
                            txt[colTok] = Quote(c.Name);
                            if (t[eq].T != "=") { pre[eq + 1] = Quote(c.Name) + (t[eq].T == "+=" ? " + " : " - ") + pre[eq + 1]; txt[eq] = "="; }
                            if (j - 1 >= eq + 1) Wrap(eq + 1, j - 1, c);
                        }
                    }
                    start = j + 1;
                    if (stop) break;
                }
            }
            if (limitForDml != null) LimitDml(tr);
        }

        /// <summary>UPDATE/DELETE TOP (n): restricts the statement to the first n matching rows.</summary>
        void LimitDml(TableRef tr)
        {
            int where = -1;
            for (int j = 0; j < t.Count; j++) if (t[j].Is("WHERE")) { where = j; break; }
            int last = t.Count - 1;
            string cond = "rowid IN (SELECT rowid FROM " + Quote(tr.Name) + (where >= 0 ? " WHERE " : "");
            if (where >= 0) { txt[where] = "WHERE " + cond; suf[last] += " LIMIT " + limitForDml + ")"; }
            else suf[last] += " WHERE " + cond + " LIMIT " + limitForDml + ")";
        }

        // ---------- comparisons ----------
        static bool Simple(Tok k) { return k != null && (k.K == TK.Str || k.K == TK.NStr || k.K == TK.Var || k.K == TK.Hex); }

        void Coerce(int i, ColDef c)
        {
            if (c != null) Coerce(i, c.Type);
        }

        void Coerce(int i, SqlType type)
        {
            if (type == null || type.IsString) return;
            pre[i] = "__co(" + Lit(type.Name == "BINARY" ? "VARBINARY(MAX)" : type.ToString()) + ", " + pre[i];
            suf[i] = ")" + suf[i];
        }

        /// <summary>The type of the operand ending (left) or starting (right) at i: a column or a typed function.</summary>
        SqlType OperandType(int i, bool left)
        {
            var c = Column(i);
            if (c != null) return c.Type;
            var k = At(i);
            if (k == null) return null;
            if (left && k.K == TK.RParen)
            {
                int open = MatchBack(i);
                if (At(open - 1) != null && At(open - 1).K == TK.Ident) return Hint(open - 1, i);
            }
            if (!left && k.K == TK.Ident && At(i + 1) != null && At(i + 1).K == TK.LParen) return Hint(i, Match(i + 1));
            if (!left && At(i + 1) != null && At(i + 1).K == TK.Dot) { c = Column(i + 2); return c?.Type; }
            return null;
        }

        void Comparisons()
        {
            for (int i = 1; i < t.Count; i++)
            {
                var k = t[i];
                bool cmp = k.K == TK.Op && (k.T == "=" || k.T == "<>" || k.T == "!=" || k.T == "<" || k.T == ">" || k.T == "<=" || k.T == ">=" || k.T == "==" || k.T == "!<" || k.T == "!>");
                if (cmp && !assign[i])
                {
                    if (Simple(At(i + 1))) Coerce(i + 1, OperandType(i - 1, true));
                    else if (Simple(At(i - 1))) Coerce(i - 1, OperandType(i + 1, false));
                    continue;
                }
                if (k.Is("IN") && At(i + 1) != null && At(i + 1).K == TK.LParen)
                {
                    int col = i - 1;
                    if (At(col) != null && At(col).Is("NOT")) col--;
                    var c = Column(col);
                    if (c == null || c.Type.IsString) continue;
                    int close = Match(i + 1);
                    if (At(i + 2) != null && At(i + 2).Is("SELECT")) continue;
                    for (int j = i + 2; j < close; j++) if (Simple(t[j])) Coerce(j, c);
                }
                if (k.Is("BETWEEN"))
                {
                    var c = Column(i - 1);
                    if (c == null) continue;
                    if (Simple(At(i + 1))) Coerce(i + 1, c);
                    if (At(i + 2) != null && At(i + 2).Is("AND") && Simple(At(i + 3))) Coerce(i + 3, c);
                }
            }
        }

        // ---------- '+' on text ----------
        bool TextAt(int i, bool left)
        {
            var k = At(i);
            if (k == null) return false;
            if (k.K == TK.Str || k.K == TK.NStr) return true;
            if (k.K == TK.Var) { var vt = e.VariableType(k.T); return vt != null && vt.IsString; }
            if (left && k.K == TK.RParen)
            {
                int open = MatchBack(i);
                var f = At(open - 1);
                if (f != null && f.K == TK.Ident)
                {
                    if (StringFns.Contains(f.T)) return true;
                    var h = Hint(open - 1, i);
                    return h != null && h.IsString;
                }
                return false;
            }
            if (!left && k.K == TK.Ident && At(i + 1) != null && At(i + 1).K == TK.LParen)
            {
                if (StringFns.Contains(k.T)) return true;
                var h = Hint(i, Match(i + 1));
                return h != null && h.IsString;
            }
            if (!left && At(i + 1) != null && At(i + 1).K == TK.Dot) return TextAt(i + 2, false);
            var c = Column(i);
            return c != null && c.Type.IsString;
        }

        void Concats()
        {
            var padded = new HashSet<int>();
            for (int i = 1; i < t.Count - 1; i++)
                if (t[i].IsOp("+") && (TextAt(i - 1, true) || TextAt(i + 1, false)))
                {
                    txt[i] = "||";
                    // a CHAR(n) column keeps its trailing spaces in a concatenation
                    Pad(i - 1, At(i - 2) != null && At(i - 2).K == TK.Dot ? i - 3 : i - 1, padded);
                    int end = At(i + 2) != null && At(i + 2).K == TK.Dot ? i + 3 : i + 1;
                    if (!(At(end + 1) != null && At(end + 1).K == TK.LParen)) Pad(end, i + 1, padded);
                }
        }

        void Pad(int colTok, int start, HashSet<int> padded)
        {
            if (start < 0 || padded.Contains(colTok)) return;
            var c = Column(colTok);
            if (c == null || !c.Type.IsFixedString || c.Type.Length <= 0) return;
            padded.Add(colTok);
            pre[start] = "__pad(" + pre[start];
            suf[colTok] += ", " + c.Type.Length + ")";
        }
    }
}
