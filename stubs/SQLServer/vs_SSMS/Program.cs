// Stands in for vs_SSMS.exe, the SQL Server Management Studio installer that TelviVan runs after setup.
// There are no management tools to install on this system, so it only exits with success.
namespace SQLServerTools
{
    static class Program
    {
        static int Main()
        {
            return 0;
        }
    }
}
