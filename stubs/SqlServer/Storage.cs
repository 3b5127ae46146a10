// Stands in for Microsoft SQL Server: its database files. Each database is one SQLite file in the data
// folder (Mono.Data.Sqlite over libsqlite3); master.sqlite lists the databases (sys.databases).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    internal class Storage
    {
        readonly string folder;
        readonly object sync = new object();
        static bool functionsRegistered;

        public Storage(string folder)
        {
            this.folder = folder;
            lock (typeof(Storage))
            {
                if (!functionsRegistered) { SqlFunctions.RegisterAll(); functionsRegistered = true; }
            }
            using (var c = OpenFile(MasterFile))
            {
                Exec(c, "CREATE TABLE IF NOT EXISTS databases (database_id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT COLLATE CIRT UNIQUE, " +
                        "create_date TEXT, collation_name TEXT COLLATE CIRT, state INTEGER DEFAULT 0, state_desc TEXT DEFAULT 'ONLINE', user_access INTEGER DEFAULT 0, user_access_desc TEXT DEFAULT 'MULTI_USER')");
                using (var k = c.CreateCommand())
                {
                    k.CommandText = "SELECT COUNT(*) FROM databases";
                    if (Convert.ToInt64(k.ExecuteScalar()) == 0)
                    {
                        foreach (var n in new[] { "master", "tempdb", "model", "msdb" })
                            Exec(c, "INSERT INTO databases (name, create_date, collation_name) VALUES ('" + n + "', '" + SqlType.DateToStorage(DateTime.Now) + "', 'SQL_Latin1_General_CP1_CI_AS')");
                    }
                }
                InitMeta(c);
            }
        }

        string MasterFile { get { return Path.Combine(folder, "master.sqlite"); } }

        public string FileFor(string name)
        {
            if (string.Equals(name, "master", StringComparison.OrdinalIgnoreCase)) return MasterFile;
            var sb = new StringBuilder();
            foreach (char ch in name.ToLowerInvariant()) sb.Append(char.IsLetterOrDigit(ch) || ch == '_' || ch == '-' ? ch : '_');
            return Path.Combine(folder, "db_" + sb + ".sqlite");
        }

        static void Exec(SqliteConnection c, string sql)
        {
            using (var k = c.CreateCommand()) { k.CommandText = sql; k.ExecuteNonQuery(); }
        }

        static void InitMeta(SqliteConnection c)
        {
            Exec(c, "CREATE TABLE IF NOT EXISTS __columns (tbl TEXT COLLATE NOCASE, col TEXT COLLATE NOCASE, ord INTEGER, type TEXT, ident INTEGER, pk INTEGER, pkname TEXT, nn INTEGER, dflt TEXT)");
            Exec(c, "CREATE TABLE IF NOT EXISTS __procs (name TEXT COLLATE NOCASE PRIMARY KEY, definition TEXT)");
        }

        SqliteConnection OpenFile(string file)
        {
            var c = new SqliteConnection("Data Source=" + file + ";Version=3;Default Timeout=30;");
            c.Open();
            Exec(c, "PRAGMA busy_timeout = 30000");
            return c;
        }

        readonly Dictionary<string, int> schemaVersions = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Changes whenever a session changes the tables of a database, so others drop their cached schemas.</summary>
        public int SchemaVersion(string database)
        {
            lock (schemaVersions) { int v; schemaVersions.TryGetValue(database, out v); return v; }
        }

        public void SchemaChanged(string database)
        {
            lock (schemaVersions) { int v; schemaVersions.TryGetValue(database, out v); schemaVersions[database] = v + 1; }
        }

        public string FindDatabase(string name)
        {
            lock (sync)
            {
                using (var c = OpenFile(MasterFile))
                using (var k = c.CreateCommand())
                {
                    k.CommandText = "SELECT name FROM databases WHERE name = @n";
                    k.Parameters.Add(new SqliteParameter("@n", name));
                    return k.ExecuteScalar() as string;
                }
            }
        }

        public SqliteConnection Open(string name)
        {
            var c = OpenFile(FileFor(name));
            InitMeta(c);
            if (!string.Equals(name, "master", StringComparison.OrdinalIgnoreCase))
                Exec(c, "ATTACH DATABASE '" + MasterFile.Replace("'", "''") + "' AS sys");
            return c;
        }

        public void CreateDatabase(string name)
        {
            lock (sync)
            {
                if (FindDatabase(name) != null)
                    throw new SqlServerError(1801, 16, "Database '" + name + "' already exists. Choose a different database name.");
                string file = FileFor(name);
                foreach (var f in new[] { file, file + "-wal", file + "-shm" }) if (File.Exists(f)) File.Delete(f);
                // The new file gets only the metadata tables; nothing is copied from model, as SQL
                // Server does for each new database.
                using (var c = OpenFile(file)) InitMeta(c);
                using (var c = OpenFile(MasterFile))
                using (var k = c.CreateCommand())
                {
                    k.CommandText = "INSERT INTO databases (name, create_date, collation_name) VALUES (@n, @d, 'SQL_Latin1_General_CP1_CI_AS')";
                    k.Parameters.Add(new SqliteParameter("@n", name));
                    k.Parameters.Add(new SqliteParameter("@d", SqlType.DateToStorage(DateTime.Now)));
                    k.ExecuteNonQuery();
                }
            }
        }

        public void DropDatabase(string name)
        {
            lock (sync)
            {
                string canonical = FindDatabase(name);
                if (canonical == null || IsSystem(canonical))
                    throw new SqlServerError(3701, 11, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.");
                using (var c = OpenFile(MasterFile))
                using (var k = c.CreateCommand())
                {
                    k.CommandText = "DELETE FROM databases WHERE name = @n";
                    k.Parameters.Add(new SqliteParameter("@n", canonical));
                    k.ExecuteNonQuery();
                }
                string file = FileFor(canonical);
                // The files are deleted even while other sessions have the database open, and a
                // failed delete is ignored. SQL Server refuses to drop a database that is in use.
                foreach (var f in new[] { file, file + "-wal", file + "-shm" })
                    try { if (File.Exists(f)) File.Delete(f); } catch (IOException) { }
            }
        }

        /// <summary>
        /// This method only records the mode in the databases row and neither closes nor refuses
        /// any connection. SQL Server enforces SINGLE_USER and RESTRICTED_USER on connections.
        /// </summary>
        public void SetUserAccess(string name, string access)
        {
            lock (sync)
            {
                using (var c = OpenFile(MasterFile))
                using (var k = c.CreateCommand())
                {
                    k.CommandText = "UPDATE databases SET user_access_desc = @a, user_access = @v WHERE name = @n";
                    k.Parameters.Add(new SqliteParameter("@a", access));
                    k.Parameters.Add(new SqliteParameter("@v", access == "SINGLE_USER" ? 1 : access == "RESTRICTED_USER" ? 2 : 0));
                    k.Parameters.Add(new SqliteParameter("@n", name));
                    k.ExecuteNonQuery();
                }
            }
        }

        public static bool IsSystem(string name)
        {
            foreach (var n in new[] { "master", "tempdb", "model", "msdb" })
                if (string.Equals(n, name, StringComparison.OrdinalIgnoreCase)) return true;
            return false;
        }
    }
}
