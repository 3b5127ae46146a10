using System;

namespace TelviVan
{
    static class Program
    {
        /// <summary>
        /// Installs SQL Server and its tools, then builds the database: TelviVan [instance [database]].
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            string instance = args.Length > 0 ? args[0] : "TORRELIO";
            string database = args.Length > 1 ? args[1] : "Melveza";
            SQL_Operations operations = new SQL_Operations();
            operations.InstallSQL(instance);
            operations.InstallTools();
            operations.CreateDatabase(database, instance);
        }
    }
}
