// Stands in for Microsoft SQL Server: the command line that starts the instance.
// mono SqlServer.exe --port N --data DIR --instance NAME --sa-password PW
using System;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = 1433;
            string data = "data", instance = "MSSQLSERVER", password = "";
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i].ToLowerInvariant())
                {
                    case "--port": port = int.Parse(args[i + 1]); break;
                    case "--data": data = args[i + 1]; break;
                    case "--instance": instance = args[i + 1]; break;
                    case "--sa-password": password = args[i + 1]; break;
                    default: Console.Error.WriteLine("unknown option " + args[i]); return 2;
                }
            }
            var server = new TdsServer(data, instance, password, port) { AnswerBrowser = true };
            server.Start();
            TdsServer.Log("instance " + instance + " listening on 127.0.0.1," + server.Port + ", data in " + data);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
