// Stands in for Microsoft SQL Server: runs T-SQL batches, RPC calls and stored procedures for one
// session over the SQLite file of its current database, and writes the results as TDS tokens.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    internal class Variable
    {
        public SqlType Type;
        public object Value;
    }

    internal class ReturnSignal : Exception
    {
        public readonly int Value;
        public ReturnSignal(int v) { Value = v; }
    }

    internal class LoopSignal : Exception
    {
        public bool Break;
    }

    internal class ProcArg
    {
        public string Name;
        public object Value;
        public SqlType Type;
        public bool Output;
        public string OutVar;
        public bool IsDefault;
    }

    internal class Engine : IDisposable
    {
        readonly TdsSession session;
        readonly Storage storage;
        public string Database = "master";
        SqliteConnection conn;
        readonly Dictionary<string, TableSchema> schemas = new Dictionary<string, TableSchema>(StringComparer.OrdinalIgnoreCase);
        Dictionary<string, Variable> vars = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
        public object Identity;
        public long RowCount;
        public int TranCount;
        long tranId = 0;
        bool fmtOnly, noBrowse, noCount;
        TdsWriter w;
        int procDepth;

        public Engine(TdsSession session)
        {
            this.session = session;
            storage = session.Server.Storage;
        }

        public void Dispose()
        {
            try { if (TranCount > 0) Exec("ROLLBACK"); } catch { }
            conn?.Dispose();
            conn = null;
        }

        byte[] Descriptor { get { return BitConverter.GetBytes(tranId); } }

        // ---------- database context ----------
        public void UseDatabase(string name, TdsWriter writer)
        {
            string canonical = storage.FindDatabase(name);
            if (canonical == null) throw new SqlServerError(911, 16, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");
            // Changing database with a transaction open rolls that transaction back and sets the
            // count to zero here. SQL Server keeps the transaction open across USE, because a
            // transaction there can span databases.
            if (conn != null && TranCount > 0) { try { Exec("ROLLBACK"); } catch { } TranCount = 0; }
            conn?.Dispose();
            conn = storage.Open(canonical);
            schemas.Clear();
            string old = Database;
            Database = canonical;
            if (writer != null)
            {
                writer.EnvChange(1, canonical, old);
                writer.Info(5701, 1, 0, "Changed database context to '" + canonical + "'.");
            }
        }

        /// <summary>Another session dropped or took this database: fall back to master.</summary>
        internal void LeaveDatabase(string name)
        {
            lock (this)
            {
                if (!string.Equals(Database, name, StringComparison.OrdinalIgnoreCase)) return;
                try { if (TranCount > 0) Exec("ROLLBACK"); } catch { }
                TranCount = 0;
                conn?.Dispose();
                conn = storage.Open("master");
                schemas.Clear();
                Database = "master";
            }
        }

        public void ResetConnection(bool keepTransaction)
        {
            if (!keepTransaction && TranCount > 0) { try { Exec("ROLLBACK"); } catch { } TranCount = 0; }
            vars.Clear();
            fmtOnly = noBrowse = noCount = false;
            Identity = null;
            string login = storage.FindDatabase(session.LoginDatabase) ?? "master";
            if (!string.Equals(login, Database, StringComparison.OrdinalIgnoreCase) || conn == null) UseDatabase(login, null);
        }

        // ---------- schema ----------
        int schemaVersion = -1;

        void SchemaChanged()
        {
            schemas.Clear();
            storage.SchemaChanged(Database);
        }

        internal TableSchema GetTable(string name)
        {
            TableSchema s;
            int version = storage.SchemaVersion(Database);
            if (version != schemaVersion) { schemas.Clear(); schemaVersion = version; }
            if (schemas.TryGetValue(name, out s)) return s;
            string canonical;
            using (var k = conn.CreateCommand())
            {
                k.CommandText = "SELECT name FROM main.sqlite_master WHERE type IN ('table','view') AND name = @n COLLATE NOCASE";
                k.Parameters.Add(new SqliteParameter("@n", name));
                canonical = k.ExecuteScalar() as string;
            }
            if (canonical == null) return null;
            s = new TableSchema { Name = canonical };
            using (var k = conn.CreateCommand())
            {
                k.CommandText = "SELECT col, type, ident, pk, pkname, nn, dflt FROM main.__columns WHERE tbl = @n ORDER BY ord";
                k.Parameters.Add(new SqliteParameter("@n", canonical));
                using (var r = k.ExecuteReader())
                    while (r.Read())
                        s.Cols.Add(new ColDef
                        {
                            Name = r.GetString(0), Type = SqlType.Parse(r.GetString(1)), Identity = r.GetInt64(2) != 0, PK = r.GetInt64(3) != 0,
                            PkName = r.IsDBNull(4) ? null : r.GetString(4), NotNull = r.GetInt64(5) != 0, Default = r.IsDBNull(6) ? null : r.GetString(6)
                        });
            }
            if (s.Cols.Count == 0)
            {
                using (var k = conn.CreateCommand())
                {
                    k.CommandText = "PRAGMA main.table_info(" + Quote(canonical) + ")";
                    using (var r = k.ExecuteReader())
                        while (r.Read())
                        {
                            string decl = r.IsDBNull(2) ? "" : r.GetString(2).ToUpperInvariant();
                            string type = decl.Contains("INT") ? "BIGINT" : decl.Contains("BLOB") ? "VARBINARY(MAX)" : decl.Contains("REAL") ? "FLOAT" : "NVARCHAR(4000)";
                            s.Cols.Add(new ColDef { Name = r.GetString(1), Type = SqlType.Parse(type), NotNull = r.GetInt64(3) != 0, PK = r.GetInt64(5) != 0 });
                        }
                }
            }
            schemas[name] = s;
            return s;
        }

        static string Quote(string n) { return "`" + n.Replace("`", "``") + "`"; }
        static string Lit(string s) { return "'" + s.Replace("'", "''") + "'"; }

        void Exec(string sql)
        {
            using (var k = conn.CreateCommand()) { k.CommandText = sql; k.ExecuteNonQuery(); }
        }

        // ---------- variables ----------
        internal void CheckVariable(string name)
        {
            if (!vars.ContainsKey(name)) throw new SqlServerError(137, 15, "Must declare the scalar variable \"" + name + "\".");
        }

        internal SqlType VariableType(string name)
        {
            Variable v;
            return vars.TryGetValue(name, out v) ? v.Type : null;
        }

        object ParamValue(string name)
        {
            switch (name)
            {
                case "@__identity": return Identity;
                case "@__rowcount": return RowCount;
                case "@__trancount": return (long)TranCount;
                // @@VERSION always gives this fixed text in this stub. SQL Server reports its own
                // product version, edition and operating system.
                case "@__version": return "Microsoft SQL Server 2008 R2 (SQL Server stand-in over SQLite) 10.50.1600.1";
                case "@__servername": return Environment.MachineName + "\\" + session.Server.InstanceName;
                case "@__spid": return (long)session.Spid;
            }
            return vars[name].Value;
        }

        SqliteCommand Command(Translation tr)
        {
            var k = conn.CreateCommand();
            k.CommandText = tr.Sql;
            foreach (var p in tr.Params)
            {
                object v = ParamValue(p);
                k.Parameters.Add(new SqliteParameter(p, v ?? DBNull.Value));
            }
            return k;
        }

        // ---------- entry points ----------
        public void ExecuteBatch(string sql, TdsWriter writer)
        {
            lock (this)
            {
                w = writer;
                SqlFunctions.CurrentSession = session;
                try
                {
                    var stmts = SqlParser.Parse(sql);
                    RunList(stmts);
                }
                catch (ReturnSignal) { }
                catch (LoopSignal) { }
                catch (SqlServerError ex) { LogError(ex, sql); w.Error(ex.Number, 1, ex.Class, ex.Message); w.Done(TdsWriter.DoneError, 0, false); }
                finally { w = null; }
            }
        }

        static readonly bool logErrors = Environment.GetEnvironmentVariable("SQLSTANDIN_LOG") != null;

        static void LogError(SqlServerError ex, string sql)
        {
            if (logErrors) TdsServer.Log("error " + ex.Number + ": " + ex.Message + " <- " + sql);
        }

        public void ExecuteRpc(string proc, List<RpcParam> ps, TdsWriter writer)
        {
            lock (this)
            {
                w = writer;
                SqlFunctions.CurrentSession = session;
                int status = 0;
                var args = new List<ProcArg>();
                foreach (var p in ps)
                {
                    string n = string.IsNullOrEmpty(p.Name) ? null : (p.Name.StartsWith("@") ? p.Name : "@" + p.Name);
                    args.Add(new ProcArg { Name = n, Type = p.Type, Value = p.Type.ToStorage(p.Value), Output = p.Output });
                }
                bool error = false;
                try
                {
                    w.InProc = true;
                    status = CallProcedure(proc, args);
                }
                catch (SqlServerError ex) { LogError(ex, proc + " " + (ps.Count > 0 ? Convert.ToString(ps[0].Value) : "")); w.Error(ex.Number, 1, ex.Class, ex.Message); error = true; status = -6; }
                finally { w.InProc = false; }
                w.ReturnStatus(status);
                if (!error)
                    for (int i = 0; i < args.Count; i++)
                        if (args[i].Output) w.ReturnValue(i, args[i].Name ?? "", args[i].Type, args[i].Type.ToClient(args[i].Value));
                w.DoneProc(error ? TdsWriter.DoneError : (ushort)0);
                w = null;
            }
        }

        public void TransactionRequest(int req, TdsWriter writer)
        {
            lock (this)
            {
                w = writer;
                try
                {
                    switch (req)
                    {
                        case 5: BeginTran(); break;
                        case 7: CommitTran(); break;
                        case 8: RollbackTran(); break;
                        case 9: break;
                        default: throw new SqlServerError(50000, 16, "Transaction manager request " + req + " is not supported.");
                    }
                    w.Done(0, 0, false);
                }
                catch (SqlServerError ex) { w.Error(ex.Number, 1, ex.Class, ex.Message); w.Done(TdsWriter.DoneError, 0, false); }
                finally { w = null; }
            }
        }

        // ---------- transactions ----------
        void BeginTran()
        {
            if (TranCount == 0)
            {
                // An outer BEGIN TRANSACTION takes SQLite's write lock on the whole database file
                // straight away and holds it until COMMIT or ROLLBACK. Another session's writes to
                // that database then wait or end in error 1222. SQL Server locks only the rows or
                // pages it touches.
                Exec("BEGIN IMMEDIATE");
                tranId++;
                w.EnvChangeBytes(8, Descriptor, new byte[0]);
            }
            TranCount++;
        }

        void CommitTran()
        {
            if (TranCount == 0) throw new SqlServerError(3902, 16, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            TranCount--;
            if (TranCount == 0)
            {
                Exec("COMMIT");
                storage.SchemaChanged(Database);
                w.EnvChangeBytes(9, new byte[0], Descriptor);
            }
        }

        void RollbackTran()
        {
            if (TranCount == 0) throw new SqlServerError(3903, 16, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            Exec("ROLLBACK");
            TranCount = 0;
            SchemaChanged();
            w.EnvChangeBytes(10, new byte[0], Descriptor);
        }

        // ---------- statements ----------
        void RunList(List<Stmt> list)
        {
            foreach (var s in list) Run(s);
        }

        void Run(Stmt s)
        {
            if (s is BlockStmt) { RunList(((BlockStmt)s).Body); return; }
            if (s is IfStmt)
            {
                var i = (IfStmt)s;
                if (Condition(i.Cond)) Run(i.Then);
                else if (i.Else != null) Run(i.Else);
                return;
            }
            if (s is WhileStmt)
            {
                var wh = (WhileStmt)s;
                int guard = 0;
                // A WHILE loop here stops quietly after one million runs of its body, even if the
                // condition still holds. SQL Server sets no such limit.
                while (Condition(wh.Cond) && guard++ < 1000000)
                {
                    try { Run(wh.Body); }
                    catch (LoopSignal l) { if (l.Break) break; }
                }
                return;
            }
            var st = (SimpleStmt)s;
            try
            {
                RunSimple(st);
            }
            catch (SqliteException ex)
            {
                var pending = SqlFunctions.PendingError;
                SqlFunctions.PendingError = null;
                throw pending ?? Map(ex, st);
            }
        }

        SqlServerError Map(SqliteException ex, SimpleStmt st)
        {
            string m = ex.Message;
            int nl = m.LastIndexOf('\n');
            string msg = nl >= 0 ? m.Substring(nl + 1) : m;
            Func<string, string> after = key => { int i = msg.IndexOf(key, StringComparison.Ordinal); return i < 0 ? "" : msg.Substring(i + key.Length).Trim(); };
            if (msg.Contains("no such table:")) { string n = after("no such table:"); if (n.StartsWith("main.")) n = n.Substring(5); return new SqlServerError(208, 16, "Invalid object name '" + n + "'."); }
            if (msg.Contains("no such column:")) { string n = after("no such column:"); int d = n.LastIndexOf('.'); if (d >= 0) n = n.Substring(d + 1); return new SqlServerError(207, 16, "Invalid column name '" + n + "'."); }
            if (msg.Contains("UNIQUE constraint failed:"))
            {
                string n = after("UNIQUE constraint failed:");
                string table = n.Split('.')[0];
                var sch = GetTable(table);
                string pk = sch?.Cols.FirstOrDefault(c => c.PK)?.PkName ?? ("PK_" + table);
                return new SqlServerError(2627, 14, "Violation of PRIMARY KEY constraint '" + pk + "'. Cannot insert duplicate key in object 'dbo." + table + "'.");
            }
            if (msg.Contains("NOT NULL constraint failed:"))
            {
                string n = after("NOT NULL constraint failed:");
                var parts = n.Split('.');
                return new SqlServerError(515, 16, "Cannot insert the value NULL into column '" + parts[parts.Length - 1] + "', table '" + Database + ".dbo." + parts[0] + "'; column does not allow nulls. " + (st.Kw == "UPDATE" ? "UPDATE" : "INSERT") + " fails.");
            }
            if (msg.Contains("already exists")) { return new SqlServerError(2714, 16, "There is already an object named '" + msg.Split(' ').Skip(1).FirstOrDefault() + "' in the database."); }
            if (msg.Contains("syntax error")) { return new SqlServerError(102, 15, "Incorrect syntax near '" + after("near").Trim('"', ':', ' ') + "'. (" + msg + ")"); }
            if (msg.Contains("locked") || msg.Contains("busy")) TdsServer.Log("SQLite lock: " + ex);
            if (msg.Contains("locked") || msg.Contains("busy")) return new SqlServerError(1222, 16, "Lock request time out period exceeded.");
            return new SqlServerError(50000, 16, msg);
        }

        void Done(long count, bool hasCount, int curCmd = 0)
        {
            w.CurCmd = curCmd;
            w.Done(0, count, hasCount && !noCount);
        }

        bool Condition(List<Tok> cond)
        {
            var toks = new List<Tok> { new Tok { K = TK.Ident, T = "SELECT" } };
            toks.AddRange(cond);
            var tr = SqlTranslator.Translate(this, toks);
            tr.Sql = "SELECT CASE WHEN (" + tr.Sql.Substring(7) + ") THEN 1 ELSE 0 END";
            object v = Scalar(tr);
            return v != null && Convert.ToInt64(v) != 0;
        }

        object Scalar(Translation tr)
        {
            SqlFunctions.PendingError = null;
            object v;
            using (var k = Command(tr)) v = k.ExecuteScalar();
            CheckPending();
            return v is DBNull ? null : v;
        }

        static void CheckPending()
        {
            var e = SqlFunctions.PendingError;
            if (e != null) { SqlFunctions.PendingError = null; throw e; }
        }

        object Eval(List<Tok> expr)
        {
            var toks = new List<Tok> { new Tok { K = TK.Ident, T = "SELECT" } };
            toks.AddRange(expr);
            return Scalar(SqlTranslator.Translate(this, toks));
        }

        /// <summary>An empty or blank name ("[]") is refused before anything is made or dropped.</summary>
        static void RefuseEmptyName(string name)
        {
            if (name.Trim().Length == 0)
                throw new SqlServerError(1038, 15, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name. For other statements, look for empty alias names. Aliases defined as \"\" or [] are not allowed. Change the alias to a valid name.");
        }

        static string ObjectName(List<Tok> toks, ref int p)
        {
            string name = toks[p].T;
            while (p + 2 < toks.Count && toks[p + 1].K == TK.Dot && toks[p + 2].IsName) { p += 2; name = toks[p].T; }
            while (p + 1 < toks.Count && toks[p + 1].K == TK.Dot && p + 2 < toks.Count && toks[p + 2].K == TK.Dot && p + 3 < toks.Count) { p += 3; name = toks[p].T; }
            p++;
            return name;
        }

        void RunSimple(SimpleStmt st)
        {
            var t = st.Toks;
            string kw = st.Kw;
            if (fmtOnly && kw != "SET" && kw != "SELECT") return;
            switch (kw)
            {
                case "SELECT": Select(t); return;
                case "INSERT": case "UPDATE": case "DELETE": Dml(t, kw); return;
                case "SET": Set(t); return;
                case "DECLARE": Declare(t); return;
                case "USE":
                    {
                        int p = 1;
                        string name = ObjectName(t, ref p);
                        UseDatabase(name, w);
                        Done(0, false);
                        return;
                    }
                case "CREATE": Create(t, st); return;
                case "DROP": Drop(t); return;
                case "ALTER": Alter(t, st); return;
                case "EXEC": case "EXECUTE": Exec(t); return;
                case "BEGIN":
                    BeginTran(); Done(0, false); return;
                case "COMMIT":
                    CommitTran(); Done(0, false); return;
                case "ROLLBACK":
                    if (t.Count > 2 && t[2].IsName && TranCount > 0 && !t[1].Is("WORK"))
                    {
                        try { Exec("ROLLBACK TO " + Quote(t[2].T)); Done(0, false); return; } catch (SqliteException) { }
                    }
                    RollbackTran(); Done(0, false); return;
                case "SAVE":
                    if (t.Count > 2) Exec("SAVEPOINT " + Quote(t[2].T));
                    Done(0, false); return;
                case "TRUNCATE":
                    {
                        int p = 2;
                        string name = ObjectName(t, ref p);
                        var sch = GetTable(name);
                        if (sch == null) throw new SqlServerError(4701, 16, "Cannot find the object \"" + name + "\" because it does not exist or you do not have permissions.");
                        Exec("DELETE FROM " + Quote(sch.Name));
                        try { Exec("DELETE FROM main.sqlite_sequence WHERE name = " + Lit(sch.Name)); } catch (SqliteException) { }
                        Done(0, false);
                        return;
                    }
                case "PRINT":
                    {
                        object v = Eval(t.GetRange(1, t.Count - 1));
                        w.Info(0, 1, 0, Convert.ToString(v, CultureInfo.InvariantCulture));
                        return;
                    }
                case "RAISERROR":
                    {
                        int open = t.FindIndex(x => x.K == TK.LParen);
                        string msg = open >= 0 && open + 1 < t.Count ? t[open + 1].T : "error";
                        int sev = 16;
                        // Only the first argument and the severity are read. The first argument's
                        // token becomes the message as it stands, even when it is a number, and
                        // the number sent is always 50000. No format arguments are filled in. SQL
                        // Server looks up a numeric message id and substitutes %d and %s
                        // placeholders.
                        if (open + 3 < t.Count && t[open + 3].K == TK.Num) int.TryParse(t[open + 3].T, out sev);
                        if (sev <= 10) { w.Info(50000, 1, sev, msg); return; }
                        throw new SqlServerError(50000, sev, msg);
                    }
                case "RETURN":
                    {
                        int v = 0;
                        if (t.Count > 1) { object r = Eval(t.GetRange(1, t.Count - 1)); if (r != null) v = Convert.ToInt32(r); }
                        throw new ReturnSignal(v);
                    }
                case "BREAK": throw new LoopSignal { Break = true };
                case "CONTINUE": throw new LoopSignal();
                // GRANT and WAITFOR are accepted and do nothing here: no permission is recorded
                // and no delay is made. SQL Server does both.
                case "GRANT": case "WAITFOR":
                    return;
            }
            if (st.Toks[0].K != TK.Ident) throw new SqlServerError(102, 15, "Incorrect syntax near '" + st.Toks[0].T + "'.");
            throw new SqlServerError(156, 15, "Incorrect syntax near the keyword '" + st.Toks[0].T + "'.");
        }

        // ---------- SELECT ----------
        void Select(List<Tok> t)
        {
            int p = 1;
            if (p < t.Count && (t[p].Is("DISTINCT") || t[p].Is("ALL"))) p++;
            if (p < t.Count && t[p].Is("TOP")) p += (p + 1 < t.Count && t[p + 1].K == TK.LParen) ? t.FindIndex(p + 1, x => x.K == TK.RParen) - p + 1 : 2;
            if (p + 1 < t.Count && t[p].K == TK.Var && (t[p + 1].IsOp("=")))
            {
                AssignSelect(t, p);
                return;
            }
            var tr = SqlTranslator.Translate(this, t);
            SqlFunctions.PendingError = null;
            var cols = new List<ColumnInfo>();
            var rows = new List<object[]>();
            using (var k = Command(tr))
            using (var r = k.ExecuteReader())
            {
                DataTable schema = null;
                try { schema = r.GetSchemaTable(); } catch (Exception) { }
                var hints = ExpandHints(tr, r.FieldCount);
                for (int i = 0; i < r.FieldCount; i++)
                {
                    var ci = new ColumnInfo { Name = r.GetName(i) };
                    string bt = schema != null && schema.Columns.Contains("BaseTableName") ? schema.Rows[i]["BaseTableName"] as string : null;
                    string bc = schema != null && schema.Columns.Contains("BaseColumnName") ? schema.Rows[i]["BaseColumnName"] as string : null;
                    SelectItem item = hints != null ? hints[i] : null;
                    ColDef def = null;
                    if (!string.IsNullOrEmpty(bt) && !string.IsNullOrEmpty(bc) && (item == null || !item.IsExpression))
                    {
                        var sch = bt.StartsWith("__") ? null : GetTableSafe(bt);
                        def = sch?.Find(bc);
                        if (def != null) { ci.BaseTable = sch.Name; ci.BaseColumn = def.Name; }
                    }
                    if (def != null)
                    {
                        ci.Type = def.Type; ci.Nullable = !def.NotNull && !def.Identity; ci.Identity = def.Identity; ci.Key = def.PK;
                    }
                    else if (item != null && item.Hint != null) ci.Type = item.Hint;
                    if (item != null && item.IsExpression && item.Alias == null) ci.Name = "";
                    cols.Add(ci);
                }
                while (r.Read())
                {
                    var row = new object[r.FieldCount];
                    for (int i = 0; i < row.Length; i++)
                    {
                        object v;
                        try { v = r.GetValue(i); } catch (Exception) { v = r.IsDBNull(i) ? null : (object)r.GetString(i); }
                        row[i] = v is DBNull ? null : v;
                    }
                    rows.Add(row);
                    if (fmtOnly) break;
                }
            }
            CheckPending();
            for (int i = 0; i < cols.Count; i++)
                if (cols[i].Type == null) cols[i].Type = Infer(rows, i);
            foreach (var row in rows)
                for (int i = 0; i < cols.Count; i++) row[i] = cols[i].Type.ToClient(row[i]);
            RowCount = fmtOnly ? 0 : rows.Count;
            w.ColMetadata(cols);
            if (noBrowse) w.BrowseInfo(cols);
            if (!fmtOnly) foreach (var row in rows) w.Row(cols, row);
            Done(RowCount, true, 0xC1);
        }

        TableSchema GetTableSafe(string name)
        {
            try { return GetTable(name); } catch (Exception) { return null; }
        }

        List<SelectItem> ExpandHints(Translation tr, int fieldCount)
        {
            if (tr.Items == null) return null;
            var list = new List<SelectItem>();
            foreach (var it in tr.Items)
            {
                if (!it.Star) { list.Add(it); continue; }
                var srcs = tr.Tables.Where(x => it.StarQualifier == null || string.Equals(x.Alias ?? x.Name, it.StarQualifier, StringComparison.OrdinalIgnoreCase) || string.Equals(x.Name, it.StarQualifier, StringComparison.OrdinalIgnoreCase)).ToList();
                if (srcs.Any(x => x.Schema == null)) return null;
                foreach (var s in srcs) foreach (var c in s.Schema.Cols) list.Add(new SelectItem { Column = c, Hint = c.Type });
            }
            return list.Count == fieldCount ? list : null;
        }

        /// <summary>
        /// A column with no known table column or type hint gets its type from the fetched values.
        /// For example, a longest string of 12 characters gives NVARCHAR(12), and no rows or only
        /// NULLs give INT. SQL Server derives result column types from the expressions, whatever
        /// rows come back.
        /// </summary>
        static SqlType Infer(List<object[]> rows, int i)
        {
            bool anyLong = false, big = false, anyDouble = false, anyString = false, anyBytes = false, anyDec = false;
            int maxLen = 1;
            foreach (var r in rows)
            {
                var v = r[i];
                if (v == null) continue;
                if (v is long || v is int || v is bool) { anyLong = true; long l = Convert.ToInt64(v); if (l > int.MaxValue || l < int.MinValue) big = true; }
                else if (v is double || v is float) anyDouble = true;
                else if (v is decimal) anyDec = true;
                else if (v is byte[]) { anyBytes = true; maxLen = Math.Max(maxLen, ((byte[])v).Length); }
                else if (v is DateTime) return SqlType.Parse("DATETIME");
                else { anyString = true; maxLen = Math.Max(maxLen, Convert.ToString(v, CultureInfo.InvariantCulture).Length); }
            }
            if (anyString) return SqlType.Parse(maxLen > 4000 ? "NVARCHAR(MAX)" : "NVARCHAR(" + maxLen + ")");
            if (anyBytes) return SqlType.Parse(maxLen > 8000 ? "IMAGE" : "VARBINARY(" + maxLen + ")");
            if (anyDouble) return SqlType.Parse("FLOAT");
            if (anyDec) return SqlType.Parse("DECIMAL(38,10)");
            if (anyLong) return SqlType.Parse(big ? "BIGINT" : "INT");
            return SqlType.Parse("INT");
        }

        void AssignSelect(List<Tok> t, int p)
        {
            // SELECT @a = expr, @b = expr [FROM ...]
            var toks = t.GetRange(0, p);
            var targets = new List<string>();
            int i = p, d = 0;
            while (i < t.Count)
            {
                if (t[i].K == TK.Var && i + 1 < t.Count && t[i + 1].IsOp("=") && d == 0)
                {
                    targets.Add(t[i].T);
                    CheckVariable(t[i].T);
                    i += 2;
                    continue;
                }
                if (t[i].K == TK.LParen) d++;
                else if (t[i].K == TK.RParen) d--;
                toks.Add(t[i]);
                i++;
            }
            var tr = SqlTranslator.Translate(this, toks);
            SqlFunctions.PendingError = null;
            long n = 0;
            using (var k = Command(tr))
            using (var r = k.ExecuteReader())
            {
                while (r.Read())
                {
                    n++;
                    for (int j = 0; j < targets.Count && j < r.FieldCount; j++)
                    {
                        object v = r.IsDBNull(j) ? null : r.GetValue(j);
                        var var_ = vars[targets[j]];
                        var_.Value = var_.Type.Convert_(v);
                    }
                }
            }
            CheckPending();
            RowCount = n;
            Done(n, true);
        }

        // ---------- INSERT / UPDATE / DELETE ----------
        void Dml(List<Tok> t, string kw)
        {
            var tr = SqlTranslator.Translate(this, t);
            SqlFunctions.PendingError = null;
            // one statement is atomic: its own write transaction, or a savepoint inside an open one
            bool own = TranCount == 0;
            // BEGIN IMMEDIATE locks the whole database file for writing. While one statement or
            // transaction writes, no other session can write to the same database. SQL Server
            // locks at row or page level.
            Exec(own ? "BEGIN IMMEDIATE" : "SAVEPOINT __stmt");
            int n;
            List<object[]> returned = null;
            try
            {
                if (tr.Returning != null)
                {
                    returned = new List<object[]>();
                    using (var k = Command(tr))
                    using (var r = k.ExecuteReader())
                        while (r.Read())
                        {
                            var row = new object[r.FieldCount];
                            for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                            returned.Add(row);
                        }
                    n = returned.Count;
                }
                else
                    using (var k = Command(tr)) n = k.ExecuteNonQuery();
                CheckPending();
                if (kw == "INSERT" && n > 0 && tr.Target != null && tr.Target.IdentityCol != null)
                    using (var k = conn.CreateCommand()) { k.CommandText = "SELECT last_insert_rowid()"; Identity = Convert.ToInt64(k.ExecuteScalar()); }
                else if (kw == "INSERT" && tr.Target != null && tr.Target.IdentityCol == null) Identity = null;
                Exec(own ? "COMMIT" : "RELEASE __stmt");
            }
            catch
            {
                try { if (own) Exec("ROLLBACK"); else { Exec("ROLLBACK TO __stmt"); Exec("RELEASE __stmt"); } } catch { }
                throw;
            }
            if (n < 0) n = 0;
            RowCount = n;
            if (returned != null)
            {
                var cols = tr.Returning.Select(c => new ColumnInfo { Name = c.Name, Type = c.Type, Nullable = !c.NotNull && !c.Identity, Identity = c.Identity }).ToList();
                w.ColMetadata(cols);
                foreach (var row in returned)
                {
                    for (int i = 0; i < cols.Count; i++) row[i] = cols[i].Type.ToClient(row[i]);
                    w.Row(cols, row);
                }
            }
            Done(n, true, kw == "INSERT" ? 0xC3 : kw == "DELETE" ? 0xC4 : 0xC5);
        }

        // ---------- SET / DECLARE ----------
        void Set(List<Tok> t)
        {
            if (t.Count >= 3 && t[1].K == TK.Var)
            {
                string name = t[1].T;
                CheckVariable(name);
                int eq = 2;
                var expr = t.GetRange(eq + 1, t.Count - eq - 1);
                object v = Eval(expr);
                var var_ = vars[name];
                if (t[2].IsOp("+=") || t[2].IsOp("-="))
                {
                    var cur = var_.Value;
                    if (cur is string || v is string) v = Convert.ToString(cur) + Convert.ToString(v);
                    else v = t[2].T == "+=" ? Convert.ToDouble(cur) + Convert.ToDouble(v) : Convert.ToDouble(cur) - Convert.ToDouble(v);
                }
                var_.Value = var_.Type.Convert_(v);
                return;
            }
            if (t.Count >= 3)
            {
                string opt = t[1].Up;
                bool on = t[t.Count - 1].Is("ON");
                // Only FMTONLY, NO_BROWSETABLE and NOCOUNT change anything here. Every other SET
                // option, such as ANSI_NULLS, XACT_ABORT, IDENTITY_INSERT or TRANSACTION ISOLATION
                // LEVEL, is accepted and ignored, whereas SQL Server applies it.
                switch (opt)
                {
                    case "FMTONLY": fmtOnly = on; break;
                    case "NO_BROWSETABLE": noBrowse = on; break;
                    case "NOCOUNT": noCount = on; break;
                }
            }
        }

        static SqlType ReadType(List<Tok> t, ref int p)
        {
            var sb = new StringBuilder(t[p].T);
            p++;
            if (p < t.Count && t[p].K == TK.LParen)
            {
                while (p < t.Count) { sb.Append(t[p].T); if (t[p].K == TK.RParen) { p++; break; } p++; }
            }
            return SqlType.Parse(sb.ToString());
        }

        void Declare(List<Tok> t)
        {
            int p = 1;
            while (p < t.Count)
            {
                if (t[p].K != TK.Var) throw new SqlServerError(102, 15, "Incorrect syntax near '" + t[p].T + "'.");
                string name = t[p].T;
                p++;
                if (p < t.Count && t[p].Is("AS")) p++;
                // DECLARE @name TABLE is refused in this stub, while SQL Server supports table
                // variables.
                if (p < t.Count && t[p].Is("TABLE")) throw new SqlServerError(50000, 16, "Table variables are not supported by the SQL Server stand-in.");
                var type = ReadType(t, ref p);
                var v = new Variable { Type = type };
                vars[name] = v;
                if (p < t.Count && t[p].IsOp("="))
                {
                    int start = ++p, d = 0;
                    while (p < t.Count && !(d == 0 && t[p].K == TK.Comma)) { if (t[p].K == TK.LParen) d++; else if (t[p].K == TK.RParen) d--; p++; }
                    v.Value = type.Convert_(Eval(t.GetRange(start, p - start)));
                }
                if (p < t.Count && t[p].K == TK.Comma) p++;
            }
        }

        // ---------- DDL ----------
        void Create(List<Tok> t, SimpleStmt st)
        {
            int p = 1;
            if (t[p].Is("UNIQUE") || t[p].Is("CLUSTERED") || t[p].Is("NONCLUSTERED"))
            {
                bool unique = false;
                while (t[p].Is("UNIQUE") || t[p].Is("CLUSTERED") || t[p].Is("NONCLUSTERED")) { if (t[p].Is("UNIQUE")) unique = true; p++; }
                CreateIndex(t, p, unique);
                return;
            }
            string what = t[p].Up;
            p++;
            switch (what)
            {
                case "DATABASE":
                    {
                        string name = ObjectName(t, ref p);
                        RefuseEmptyName(name);
                        storage.CreateDatabase(name);
                        Done(0, false);
                        return;
                    }
                case "TABLE": CreateTable(t, p); return;
                case "INDEX": CreateIndex(t, p, false); return;
                case "PROC":
                case "PROCEDURE":
                    {
                        string name = ObjectName(t, ref p);
                        if (GetTable(name) != null || ProcDefinition(name) != null) throw new SqlServerError(2714, 16, "There is already an object named '" + name + "' in the database.");
                        using (var k = conn.CreateCommand())
                        {
                            k.CommandText = "INSERT INTO main.__procs (name, definition) VALUES (@n, @d)";
                            k.Parameters.Add(new SqliteParameter("@n", name));
                            k.Parameters.Add(new SqliteParameter("@d", st.Source));
                            k.ExecuteNonQuery();
                        }
                        Done(0, false);
                        return;
                    }
            }
            // Only DATABASE, TABLE, INDEX and PROC/PROCEDURE can be created here. CREATE VIEW,
            // FUNCTION, TRIGGER, SCHEMA and the other kinds fail with error 343, whereas SQL
            // Server creates them.
            throw new SqlServerError(343, 15, "Unknown object type '" + what + "' used in a CREATE, DROP, or ALTER statement.");
        }

        void CreateIndex(List<Tok> t, int p, bool unique)
        {
            if (t[p].Is("INDEX")) p++;
            string ix = t[p].T; p++;
            if (!t[p].Is("ON")) throw new SqlServerError(102, 15, "Incorrect syntax near '" + t[p].T + "'.");
            p++;
            string table = ObjectName(t, ref p);
            var sch = GetTable(table);
            if (sch == null) throw new SqlServerError(1088, 16, "Cannot find the object \"" + table + "\" because it does not exist or you do not have permissions.");
            var cols = new List<string>();
            int close = t.FindIndex(p, x => x.K == TK.RParen);
            for (int i = p + 1; i < close; i++) if (t[i].IsName && !t[i].Is("ASC") && !t[i].Is("DESC")) cols.Add(Quote(t[i].T));
            Exec("CREATE " + (unique ? "UNIQUE " : "") + "INDEX " + Quote(sch.Name + "." + ix) + " ON " + Quote(sch.Name) + " (" + string.Join(", ", cols) + ")");
            Done(0, false);
        }

        class ParsedColumn
        {
            public ColDef Def;
            public string Sql;
        }

        ParsedColumn ParseColumn(List<Tok> t, int s, int e, string table)
        {
            var def = new ColDef { Name = t[s].T };
            int p = s + 1;
            var type = ReadType(t, ref p);
            if (p <= e && t[p].Is("VARYING")) { p++; type.Name = type.Name == "CHAR" ? "VARCHAR" : "NVARCHAR"; }
            def.Type = type;
            string dflt = null;
            bool unique = false;
            string constraint = null;
            while (p <= e)
            {
                var k = t[p];
                // The seed and increment in IDENTITY(seed, increment) are skipped, so values come
                // from SQLite's AUTOINCREMENT, which starts at 1 and steps by 1. SQL Server uses
                // the given seed and increment.
                if (k.Is("IDENTITY")) { def.Identity = true; p++; if (p <= e && t[p].K == TK.LParen) p = t.FindIndex(p, x => x.K == TK.RParen) + 1; continue; }
                if (k.Is("NOT") && p + 1 <= e && t[p + 1].Is("NULL")) { def.NotNull = true; p += 2; continue; }
                if (k.Is("NULL")) { p++; continue; }
                if (k.Is("CONSTRAINT")) { constraint = t[p + 1].T; p += 2; continue; }
                // A key with no CONSTRAINT name is called PK__ plus the table name. SQL Server
                // adds a generated suffix to such a name.
                if (k.Is("PRIMARY")) { def.PK = true; def.PkName = constraint ?? ("PK__" + table); p += 2; continue; }
                if (k.Is("UNIQUE")) { unique = true; p++; continue; }
                if (k.Is("CLUSTERED") || k.Is("NONCLUSTERED") || k.Is("ASC") || k.Is("DESC") || k.Is("ROWGUIDCOL") || k.Is("SPARSE")) { p++; continue; }
                // COLLATE is skipped, so the column keeps the stub's own comparison rules rather
                // than the named collation that SQL Server would apply.
                if (k.Is("COLLATE")) { p += 2; continue; }
                if (k.Is("DEFAULT"))
                {
                    int start = ++p;
                    if (p <= e && t[p].K == TK.LParen) p = MatchParen(t, p) + 1;
                    else { if (p <= e && t[p].IsOp("-")) p++; p++; if (p <= e && t[p].K == TK.LParen) p = MatchParen(t, p) + 1; }
                    var toks = new List<Tok> { new Tok { K = TK.Ident, T = "SELECT" } };
                    toks.AddRange(t.GetRange(start, p - start));
                    dflt = SqlTranslator.Translate(this, toks).Sql.Substring(7);
                    continue;
                }
                // CHECK and REFERENCES on a column are skipped, so neither is enforced here. SQL
                // Server enforces both.
                if (k.Is("CHECK")) { p = MatchParen(t, p + 1) + 1; continue; }
                if (k.Is("REFERENCES") || k.Is("FOREIGN"))
                {
                    p++;
                    while (p <= e && !(t[p].Is("NOT") || t[p].Is("NULL") || t[p].Is("DEFAULT") || t[p].Is("CONSTRAINT"))) p++;
                    continue;
                }
                p++;
            }
            if (def.PK) def.NotNull = true;
            def.Default = dflt;
            var sb = new StringBuilder(Quote(def.Name));
            // An identity column becomes SQLite's INTEGER PRIMARY KEY, so it is unique even when
            // not declared a key. A declared key on other columns is then only made UNIQUE. In SQL
            // Server an identity column is not unique by itself.
            if (def.Identity) sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT");
            else
            {
                sb.Append(' ').Append(type.StorageType);
                if (def.NotNull) sb.Append(" NOT NULL");
                if (unique) sb.Append(" UNIQUE");
                if (dflt != null) sb.Append(" DEFAULT (__cv(" + Lit(type.ToString()) + ", " + dflt + ", " + Lit(def.Name) + "))");
            }
            return new ParsedColumn { Def = def, Sql = sb.ToString() };
        }

        static int MatchParen(List<Tok> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].K == TK.LParen) d++;
                else if (t[i].K == TK.RParen) { d--; if (d == 0) return i; }
            }
            return t.Count - 1;
        }

        static List<Tuple<int, int>> SplitList(List<Tok> t, int open, int close)
        {
            var list = new List<Tuple<int, int>>();
            int d = 0, start = open + 1;
            for (int i = open + 1; i <= close; i++)
            {
                if (i < close && t[i].K == TK.LParen) d++;
                else if (i < close && t[i].K == TK.RParen) d--;
                if (i == close || (d == 0 && t[i].K == TK.Comma)) { if (i > start) list.Add(Tuple.Create(start, i - 1)); start = i + 1; }
            }
            return list;
        }

        void CreateTable(List<Tok> t, int p)
        {
            string name = ObjectName(t, ref p);
            if (GetTable(name) != null || ProcDefinition(name) != null) throw new SqlServerError(2714, 16, "There is already an object named '" + name + "' in the database.");
            if (p >= t.Count || t[p].K != TK.LParen) throw new SqlServerError(102, 15, "Incorrect syntax near '" + name + "'.");
            int close = MatchParen(t, p);
            var cols = new List<ParsedColumn>();
            var extra = new List<string>();
            List<string> tablePk = null;
            string tablePkName = null;
            foreach (var part in SplitList(t, p, close))
            {
                int s = part.Item1;
                string constraint = null;
                if (t[s].Is("CONSTRAINT")) { constraint = t[s + 1].T; s += 2; }
                if (t[s].Is("PRIMARY") || t[s].Is("UNIQUE"))
                {
                    int open = t.FindIndex(s, x => x.K == TK.LParen);
                    var names = new List<string>();
                    for (int i = open + 1; i < MatchParen(t, open); i++) if (t[i].IsName && !t[i].Is("ASC") && !t[i].Is("DESC")) names.Add(t[i].T);
                    if (t[s].Is("PRIMARY")) { tablePk = names; tablePkName = constraint ?? "PK__" + name; }
                    else extra.Add("UNIQUE (" + string.Join(", ", names.Select(Quote)) + ")");
                    continue;
                }
                // FOREIGN KEY, CHECK and INDEX elements of the table are skipped, so none of them
                // exists or is enforced here. SQL Server creates and enforces them.
                if (t[s].Is("FOREIGN") || t[s].Is("CHECK") || t[s].Is("INDEX")) continue;
                var pc = ParseColumn(t, s, part.Item2, name);
                if (cols.Any(c => string.Equals(c.Def.Name, pc.Def.Name, StringComparison.OrdinalIgnoreCase)))
                    throw new SqlServerError(2705, 16, "Column names in each table must be unique. Column name '" + pc.Def.Name + "' in table '" + name + "' is specified more than once.");
                cols.Add(pc);
            }
            if (tablePk != null)
                foreach (var c in cols)
                    if (tablePk.Any(n => string.Equals(n, c.Def.Name, StringComparison.OrdinalIgnoreCase))) { c.Def.PK = true; c.Def.NotNull = true; c.Def.PkName = tablePkName; }
            var pkCols = cols.Where(c => c.Def.PK).ToList();
            bool identityPk = pkCols.Count == 1 && pkCols[0].Def.Identity;
            var defs = new List<string>();
            foreach (var c in cols)
            {
                string sql = c.Sql;
                if (c.Def.PK && !c.Def.Identity && pkCols.Count == 1 && !cols.Any(x => x.Def.Identity)) sql += " PRIMARY KEY";
                else if (c.Def.PK && !c.Def.Identity && pkCols.Count == 1) sql += " UNIQUE";
                defs.Add(sql);
            }
            if (pkCols.Count > 1)
                defs.Add((cols.Any(x => x.Def.Identity) ? "UNIQUE (" : "PRIMARY KEY (") + string.Join(", ", pkCols.Select(c => Quote(c.Def.Name))) + ")");
            defs.AddRange(extra);
            Exec("CREATE TABLE " + Quote(name) + " (" + string.Join(", ", defs) + ")");
            int ord = 0;
            foreach (var c in cols) InsertMeta(name, c.Def, ++ord);
            SchemaChanged();
            Done(0, false);
        }

        void InsertMeta(string table, ColDef d, int ord)
        {
            using (var k = conn.CreateCommand())
            {
                k.CommandText = "INSERT INTO main.__columns (tbl, col, ord, type, ident, pk, pkname, nn, dflt) VALUES (@t, @c, @o, @ty, @i, @p, @pn, @nn, @df)";
                k.Parameters.Add(new SqliteParameter("@t", table));
                k.Parameters.Add(new SqliteParameter("@c", d.Name));
                k.Parameters.Add(new SqliteParameter("@o", ord));
                k.Parameters.Add(new SqliteParameter("@ty", d.Type.ToString()));
                k.Parameters.Add(new SqliteParameter("@i", d.Identity ? 1 : 0));
                k.Parameters.Add(new SqliteParameter("@p", d.PK ? 1 : 0));
                k.Parameters.Add(new SqliteParameter("@pn", (object)d.PkName ?? DBNull.Value));
                k.Parameters.Add(new SqliteParameter("@nn", d.NotNull ? 1 : 0));
                k.Parameters.Add(new SqliteParameter("@df", (object)d.Default ?? DBNull.Value));
                k.ExecuteNonQuery();
            }
        }

        void Drop(List<Tok> t)
        {
            int p = 1;
            string what = t[p].Up;
            p++;
            bool ifExists = false;
            if (p + 1 < t.Count && t[p].Is("IF") && t[p + 1].Is("EXISTS")) { ifExists = true; p += 2; }
            while (p < t.Count)
            {
                string name = ObjectName(t, ref p);
                switch (what)
                {
                    case "DATABASE":
                        {
                            RefuseEmptyName(name);
                            string canonical = storage.FindDatabase(name);
                            if (canonical == null) { if (ifExists) break; throw new SqlServerError(3701, 11, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission."); }
                            if (string.Equals(canonical, Database, StringComparison.OrdinalIgnoreCase))
                                throw new SqlServerError(3702, 16, "Cannot drop database \"" + canonical + "\" because it is currently in use.");
                            // Other sessions using the database are moved to master, with their
                            // open transactions rolled back, and the drop goes ahead. SQL Server
                            // instead refuses the drop with error 3702 while any session is using
                            // the database.
                            foreach (var s in session.Server.Sessions())
                                if (s != session && s.Engine != null) s.Engine.LeaveDatabase(canonical);
                            storage.DropDatabase(canonical);
                            break;
                        }
                    case "TABLE":
                    case "VIEW":
                        {
                            var sch = GetTable(name);
                            if (sch == null) { if (ifExists) break; throw new SqlServerError(3701, 11, "Cannot drop the table '" + name + "', because it does not exist or you do not have permission."); }
                            Exec("DROP " + what + " " + Quote(sch.Name));
                            Exec("DELETE FROM main.__columns WHERE tbl = " + Lit(sch.Name));
                            SchemaChanged();
                            break;
                        }
                    case "PROC":
                    case "PROCEDURE":
                        {
                            if (ProcDefinition(name) == null) { if (ifExists) break; throw new SqlServerError(3701, 11, "Cannot drop the procedure '" + name + "', because it does not exist or you do not have permission."); }
                            Exec("DELETE FROM main.__procs WHERE name = " + Lit(name));
                            procCache.Remove(name);
                            break;
                        }
                    case "INDEX":
                        {
                            string table = null;
                            if (p < t.Count && t[p].Is("ON")) { p++; table = ObjectName(t, ref p); }
                            else
                            {
                                // DROP INDEX table.index
                                int dot = -1;
                                for (int i = 2; i < t.Count; i++) if (t[i].K == TK.Dot) dot = i;
                                if (dot > 0) table = t[dot - 1].T;
                            }
                            var sch = table == null ? null : GetTable(table);
                            Exec("DROP INDEX IF EXISTS " + Quote((sch?.Name ?? table) + "." + name));
                            break;
                        }
                    default:
                        throw new SqlServerError(343, 15, "Unknown object type '" + what + "' used in a CREATE, DROP, or ALTER statement.");
                }
                if (p < t.Count && t[p].K == TK.Comma) p++;
                else break;
            }
            Done(0, false);
        }

        void Alter(List<Tok> t, SimpleStmt st)
        {
            int p = 1;
            string what = t[p].Up;
            p++;
            if (what == "DATABASE")
            {
                string name = t[p].Is("CURRENT") ? Database : ObjectName(t, ref p);
                if (t[p].Is("CURRENT")) p++;
                string canonical = storage.FindDatabase(name);
                if (canonical == null) throw new SqlServerError(5011, 14, "User does not have permission to alter database '" + name + "', the database does not exist, or the database is not in a state that allows access checks.");
                if (p + 1 < t.Count && t[p].Is("SET") && (t[p + 1].Is("SINGLE_USER") || t[p + 1].Is("MULTI_USER") || t[p + 1].Is("RESTRICTED_USER")))
                {
                    storage.SetUserAccess(canonical, t[p + 1].Up);
                    // SINGLE_USER or RESTRICTED_USER moves every other session in that database to
                    // master at once and rolls back its transaction. SQL Server waits for those
                    // sessions or, with ROLLBACK IMMEDIATE, disconnects them. ALTER DATABASE
                    // options other than user access are accepted and ignored here.
                    if (!t[p + 1].Is("MULTI_USER"))
                        foreach (var s in session.Server.Sessions())
                            if (s != session && s.Engine != null) s.Engine.LeaveDatabase(canonical);
                }
                Done(0, false);
                return;
            }
            if (what == "PROC" || what == "PROCEDURE")
            {
                string name = ObjectName(t, ref p);
                if (ProcDefinition(name) == null) throw new SqlServerError(208, 16, "Invalid object name '" + name + "'.");
                string src = st.Source;
                int i = src.IndexOf("ALTER", StringComparison.OrdinalIgnoreCase);
                src = "CREATE" + src.Substring(i + 5);
                using (var k = conn.CreateCommand())
                {
                    k.CommandText = "UPDATE main.__procs SET definition = @d WHERE name = @n";
                    k.Parameters.Add(new SqliteParameter("@n", name));
                    k.Parameters.Add(new SqliteParameter("@d", src));
                    k.ExecuteNonQuery();
                }
                procCache.Remove(name);
                Done(0, false);
                return;
            }
            if (what != "TABLE") throw new SqlServerError(343, 15, "Unknown object type '" + what + "' used in a CREATE, DROP, or ALTER statement.");
            string table = ObjectName(t, ref p);
            var sch = GetTable(table);
            if (sch == null) throw new SqlServerError(4902, 16, "Cannot find the object \"" + table + "\" because it does not exist or you do not have permissions.");
            if (t[p].Is("ADD"))
            {
                p++;
                // Adding a constraint or a default through ALTER TABLE reports success and changes
                // nothing here. SQL Server adds the constraint and enforces it.
                if (t[p].Is("CONSTRAINT") || t[p].Is("PRIMARY") || t[p].Is("FOREIGN") || t[p].Is("UNIQUE") || t[p].Is("CHECK") || t[p].Is("DEFAULT")) { Done(0, false); return; }
                if (t[p].Is("COLUMN")) p++;
                var parts = new List<Tuple<int, int>>();
                int d = 0, start = p;
                for (int i = p; i <= t.Count; i++)
                {
                    if (i < t.Count && t[i].K == TK.LParen) d++;
                    else if (i < t.Count && t[i].K == TK.RParen) d--;
                    if (i == t.Count || (d == 0 && t[i].K == TK.Comma)) { if (i > start) parts.Add(Tuple.Create(start, i - 1)); start = i + 1; }
                }
                int ord = sch.Cols.Count;
                foreach (var part in parts)
                {
                    var pc = ParseColumn(t, part.Item1, part.Item2, sch.Name);
                    if (sch.Find(pc.Def.Name) != null)
                        throw new SqlServerError(2705, 16, "Column names in each table must be unique. Column name '" + pc.Def.Name + "' in table '" + sch.Name + "' is specified more than once.");
                    string sql = Quote(pc.Def.Name) + " " + pc.Def.Type.StorageType;
                    if (pc.Def.Default != null) sql += " DEFAULT (" + pc.Def.Default + ")";
                    Exec("ALTER TABLE " + Quote(sch.Name) + " ADD COLUMN " + sql);
                    InsertMeta(sch.Name, pc.Def, ++ord);
                    SchemaChanged();
                    sch = GetTable(sch.Name);
                }
                Done(0, false);
                return;
            }
            if (t[p].Is("DROP"))
            {
                p++;
                // DROP CONSTRAINT reports success and removes nothing here, unlike SQL Server.
                if (t[p].Is("CONSTRAINT")) { Done(0, false); return; }
                if (t[p].Is("COLUMN")) p++;
                while (p < t.Count)
                {
                    string col = t[p].T;
                    p++;
                    var c = sch.Find(col);
                    if (c == null) throw new SqlServerError(4924, 16, "ALTER TABLE DROP COLUMN failed because column '" + col + "' does not exist in table '" + sch.Name + "'.");
                    Exec("ALTER TABLE " + Quote(sch.Name) + " DROP COLUMN " + Quote(c.Name));
                    Exec("DELETE FROM main.__columns WHERE tbl = " + Lit(sch.Name) + " AND col = " + Lit(c.Name));
                    SchemaChanged();
                    sch = GetTable(sch.Name);
                    if (p < t.Count && t[p].K == TK.Comma) p++;
                    if (p < t.Count && t[p].Is("COLUMN")) p++;
                }
                Done(0, false);
                return;
            }
            if (t[p].Is("ALTER") && t[p + 1].Is("COLUMN"))
            {
                p += 2;
                string col = t[p].T;
                p++;
                var c = sch.Find(col);
                if (c == null) throw new SqlServerError(4924, 16, "ALTER TABLE ALTER COLUMN failed because column '" + col + "' does not exist in table '" + sch.Name + "'.");
                var type = ReadType(t, ref p);
                bool notNull = p + 1 < t.Count && t[p].Is("NOT") && t[p + 1].Is("NULL");
                // ALTER COLUMN rewrites only the stored type and the NOT NULL flag in the column
                // metadata. Existing values are not converted and the SQLite column definition
                // stays as it was. SQL Server converts the data and fails if a value does not fit.
                Exec("UPDATE main.__columns SET type = " + Lit(type.ToString()) + ", nn = " + (notNull ? 1 : 0) + " WHERE tbl = " + Lit(sch.Name) + " AND col = " + Lit(c.Name));
                SchemaChanged();
                Done(0, false);
                return;
            }
            // Any other ALTER TABLE form, such as WITH CHECK ADD or SWITCH, reports success
            // without changing anything here. SQL Server either carries it out or raises an error.
            Done(0, false);
        }

        // ---------- procedures ----------
        class ProcInfo
        {
            public string Source;
            public List<ProcParam> Params = new List<ProcParam>();
            public List<Stmt> Body;
        }

        class ProcParam
        {
            public string Name;
            public SqlType Type;
            public bool Output;
            public List<Tok> Default;
        }

        readonly Dictionary<string, ProcInfo> procCache = new Dictionary<string, ProcInfo>(StringComparer.OrdinalIgnoreCase);

        string ProcDefinition(string name)
        {
            using (var k = conn.CreateCommand())
            {
                k.CommandText = "SELECT definition FROM main.__procs WHERE name = @n";
                k.Parameters.Add(new SqliteParameter("@n", name));
                return k.ExecuteScalar() as string;
            }
        }

        ProcInfo LoadProc(string name)
        {
            string src = ProcDefinition(name);
            if (src == null) return null;
            ProcInfo pi;
            if (procCache.TryGetValue(name, out pi) && pi.Source == src) return pi;
            pi = new ProcInfo { Source = src };
            var t = SqlParser.Lex(src);
            int p = 2;
            ObjectName(t, ref p);
            if (p < t.Count && t[p].K == TK.Semi) p += 2;
            bool paren = p < t.Count && t[p].K == TK.LParen;
            if (paren) p++;
            while (p < t.Count && t[p].K == TK.Var)
            {
                var pp = new ProcParam { Name = t[p].T };
                p++;
                if (t[p].Is("AS")) p++;
                pp.Type = ReadType(t, ref p);
                if (p < t.Count && t[p].Is("VARYING")) p++;
                if (p < t.Count && t[p].IsOp("="))
                {
                    int start = ++p;
                    if (t[p].IsOp("-")) p++;
                    p++;
                    pp.Default = t.GetRange(start, p - start);
                }
                while (p < t.Count && (t[p].Is("OUTPUT") || t[p].Is("OUT") || t[p].Is("READONLY"))) { if (!t[p].Is("READONLY")) pp.Output = true; p++; }
                pi.Params.Add(pp);
                if (p < t.Count && t[p].K == TK.Comma) p++;
            }
            if (paren && p < t.Count && t[p].K == TK.RParen) p++;
            while (p < t.Count && !t[p].Is("AS")) p++;
            p++;
            pi.Body = p < t.Count ? SqlParser.Parse(src.Substring(t[p].Pos)) : new List<Stmt>();
            procCache[name] = pi;
            return pi;
        }

        void Exec(List<Tok> t)
        {
            int p = 1;
            string retVar = null;
            if (p + 1 < t.Count && t[p].K == TK.Var && t[p + 1].IsOp("=")) { retVar = t[p].T; CheckVariable(retVar); p += 2; }
            if (p < t.Count && t[p].K == TK.LParen)
            {
                // EXEC ('dynamic sql')
                int close = MatchParen(t, p);
                var parts = new StringBuilder();
                for (int i = p + 1; i < close; i++)
                {
                    if (t[i].IsOp("+")) continue;
                    parts.Append(Convert.ToString(Eval(new List<Tok> { t[i] }), CultureInfo.InvariantCulture));
                }
                Nested(parts.ToString());
                return;
            }
            string name;
            if (t[p].K == TK.Var) { name = Convert.ToString(vars[t[p].T].Value); p++; }
            else name = ObjectName(t, ref p);
            var args = new List<ProcArg>();
            while (p < t.Count)
            {
                var a = new ProcArg();
                if (t[p].K == TK.Var && p + 1 < t.Count && t[p + 1].IsOp("=")) { a.Name = t[p].T; p += 2; }
                int start = p, d = 0;
                while (p < t.Count && !(d == 0 && (t[p].K == TK.Comma || t[p].Is("OUTPUT") || t[p].Is("OUT"))))
                {
                    if (t[p].K == TK.LParen) d++; else if (t[p].K == TK.RParen) d--;
                    p++;
                }
                var expr = t.GetRange(start, p - start);
                if (expr.Count == 1 && expr[0].Is("DEFAULT")) a.IsDefault = true;
                else if (expr.Count == 1 && expr[0].K == TK.Ident) a.Value = expr[0].T;
                else if (expr.Count > 0) a.Value = Eval(expr);
                if (expr.Count == 1 && expr[0].K == TK.Var) { a.Type = VariableType(expr[0].T); if (p < t.Count && (t[p].Is("OUTPUT") || t[p].Is("OUT"))) { a.Output = true; a.OutVar = expr[0].T; } }
                while (p < t.Count && (t[p].Is("OUTPUT") || t[p].Is("OUT"))) p++;
                if (a.Type == null) a.Type = a.Value is long ? SqlType.Parse("INT") : a.Value is double ? SqlType.Parse("FLOAT") : a.Value is byte[] ? SqlType.Parse("VARBINARY(MAX)") : SqlType.Parse("NVARCHAR(4000)");
                args.Add(a);
                if (p < t.Count && t[p].K == TK.Comma) p++;
            }
            int status = CallProcedure(name, args);
            foreach (var a in args) if (a.OutVar != null) vars[a.OutVar].Value = vars[a.OutVar].Type.Convert_(a.Value);
            if (retVar != null) vars[retVar].Value = vars[retVar].Type.Convert_((long)status);
            w.ReturnStatus(status);
            Done(0, false);
        }

        void Nested(string sql)
        {
            var saved = vars;
            vars = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            try { RunList(SqlParser.Parse(sql)); }
            catch (ReturnSignal) { }
            finally { vars = saved; }
        }

        int CallProcedure(string name, List<ProcArg> args)
        {
            if (procDepth > 32) throw new SqlServerError(217, 16, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).");
            // Only sp_executesql and sp_rename are built in. Any other system procedure, such as
            // sp_help or sp_who, is looked up among the procedures created in the current database
            // and otherwise fails with error 2812. SQL Server provides it.
            switch (name.ToLowerInvariant())
            {
                case "sp_executesql": return SpExecuteSql(args);
                case "sp_rename": return SpRename(args);
            }
            var pi = LoadProc(name);
            if (pi == null) throw new SqlServerError(2812, 16, "Could not find stored procedure '" + name + "'.");
            var scope = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            var bound = new Dictionary<ProcParam, ProcArg>();
            for (int i = 0; i < args.Count; i++)
            {
                // A positional argument that follows named ones is bound by its own position here.
                // SQL Server rejects it with error 119.
                ProcParam pp = args[i].Name != null ? pi.Params.FirstOrDefault(x => string.Equals(x.Name, args[i].Name, StringComparison.OrdinalIgnoreCase)) : (i < pi.Params.Count ? pi.Params[i] : null);
                if (pp == null)
                {
                    if (args[i].Name != null) throw new SqlServerError(8145, 16, args[i].Name + " is not a parameter for procedure " + name + ".");
                    throw new SqlServerError(8144, 16, "Procedure or function " + name + " has too many arguments specified.");
                }
                bound[pp] = args[i];
            }
            foreach (var pp in pi.Params)
            {
                ProcArg a;
                var v = new Variable { Type = pp.Type };
                if (bound.TryGetValue(pp, out a) && !a.IsDefault) v.Value = pp.Type.Convert_(a.Value);
                else if (pp.Default != null) v.Value = pp.Type.Convert_(Eval(pp.Default));
                else if (!pp.Output || a == null)
                    throw new SqlServerError(201, 16, "Procedure or function '" + name + "' expects parameter '" + pp.Name + "', which was not supplied.");
                scope[pp.Name] = v;
            }
            var saved = vars;
            vars = scope;
            int status = 0;
            procDepth++;
            bool inProc = w.InProc;
            w.InProc = true;
            try { RunList(pi.Body); }
            catch (ReturnSignal r) { status = r.Value; }
            finally { vars = saved; procDepth--; w.InProc = inProc; }
            foreach (var kv in bound)
                if (kv.Key.Output && kv.Value.Output)
                {
                    kv.Value.Value = scope[kv.Key.Name].Value;
                    if (kv.Value.OutVar == null) kv.Value.Type = kv.Key.Type;
                }
            return status;
        }

        int SpExecuteSql(List<ProcArg> args)
        {
            if (args.Count == 0) throw new SqlServerError(201, 16, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.");
            string sql = Convert.ToString(args[0].Value);
            var scope = new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase);
            var decl = new Dictionary<string, SqlType>(StringComparer.OrdinalIgnoreCase);
            if (args.Count > 1 && args[1].Value is string)
            {
                var dt = SqlParser.Lex((string)args[1].Value);
                for (int i = 0; i < dt.Count; i++)
                    if (dt[i].K == TK.Var && i + 1 < dt.Count)
                    {
                        int p = i + 1;
                        if (dt[p].Is("AS")) p++;
                        decl[dt[i].T] = ReadType(dt, ref p);
                    }
            }
            var list = args.Skip(2).ToList();
            int pos = 0;
            foreach (var kv in decl)
            {
                var a = list.FirstOrDefault(x => string.Equals(x.Name, kv.Key, StringComparison.OrdinalIgnoreCase)) ?? (pos < list.Count && list[pos].Name == null ? list[pos] : null);
                pos++;
                var type = a != null && a.Type != null && !(a.Type.IsString && !kv.Value.IsString) ? a.Type : kv.Value;
                object value = a == null ? null : a.Value;
                scope[kv.Key] = new Variable { Type = type, Value = value };
            }
            foreach (var a in list)
                if (a.Name != null && !scope.ContainsKey(a.Name)) scope[a.Name] = new Variable { Type = a.Type, Value = a.Value };
            var saved = vars;
            vars = scope;
            try { RunList(SqlParser.Parse(sql)); }
            catch (ReturnSignal) { }
            finally { vars = saved; }
            foreach (var a in list)
                if (a.Output && a.Name != null && scope.ContainsKey(a.Name)) a.Value = scope[a.Name].Value;
            return 0;
        }

        int SpRename(List<ProcArg> args)
        {
            string obj = Convert.ToString(args[0].Value).Trim();
            string newName = Convert.ToString(args[1].Value).Trim().Trim('[', ']');
            string type = args.Count > 2 ? Convert.ToString(args[2].Value).ToUpperInvariant() : "OBJECT";
            var parts = obj.Split('.').Select(x => x.Trim('[', ']')).Where(x => !x.Equals("dbo", StringComparison.OrdinalIgnoreCase)).ToList();
            // Every @objtype except COLUMN renames a table in this stub, so an INDEX or DATABASE
            // rename is not carried out as SQL Server would carry it out.
            if (type == "COLUMN")
            {
                var sch = GetTable(parts[0]);
                var c = sch?.Find(parts[parts.Count - 1]);
                if (c == null) throw new SqlServerError(15248, 11, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.");
                Exec("ALTER TABLE " + Quote(sch.Name) + " RENAME COLUMN " + Quote(c.Name) + " TO " + Quote(newName));
                Exec("UPDATE main.__columns SET col = " + Lit(newName) + " WHERE tbl = " + Lit(sch.Name) + " AND col = " + Lit(c.Name));
            }
            else
            {
                var sch = GetTable(parts[parts.Count - 1]);
                if (sch == null) throw new SqlServerError(15248, 11, "Either the parameter @objname is ambiguous or the claimed @objtype (OBJECT) is wrong.");
                Exec("ALTER TABLE " + Quote(sch.Name) + " RENAME TO " + Quote(newName));
                Exec("UPDATE main.__columns SET tbl = " + Lit(newName) + " WHERE tbl = " + Lit(sch.Name));
            }
            SchemaChanged();
            w.Info(15477, 1, 10, "Caution: Changing any part of an object name could break scripts and stored procedures.");
            return 0;
        }
    }
}
