// Stands in for SQL Server's setup.exe as TelviVan runs it (/INSTANCENAME=<name> /SAPWD=<password> among the
// other unattended-install switches): it "installs" the named instance by starting the SQL Server stand-in
// SqlServer.exe from its own folder for that instance with that sa password, detached, keeping the instance's
// data under Data/<name> beside it, and returns 0 once the instance answers on SSRP (UDP 127.0.0.1:1434) and
// accepts connections. An instance that already answers is left as it is.
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SQLServerSetup
{
    static class Program
    {
        static int Main(string[] args)
        {
            string instance = "MSSQLSERVER";
            string saPassword = string.Empty;
            foreach (string arg in args)
            {
                if (arg.StartsWith("/INSTANCENAME=", StringComparison.OrdinalIgnoreCase))
                    instance = arg.Substring("/INSTANCENAME=".Length).Trim('"');
                else if (arg.StartsWith("/SAPWD=", StringComparison.OrdinalIgnoreCase))
                    saPassword = arg.Substring("/SAPWD=".Length).Trim('"');
            }

            if (Ready(instance))
            {
                Console.WriteLine("Instance " + instance + " is already installed and running.");
                return 0;
            }

            // TelviVan starts it as .\\SQLServer\setup.exe, so its own folder is found from that path with the separators turned round.
            string folder = Path.GetDirectoryName(Path.GetFullPath(typeof(Program).Assembly.Location.Replace('\\', '/')));
            string data = Path.Combine(folder, "Data", instance);
            Directory.CreateDirectory(data);
            int port;
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            // setsid and the redirections detach the server from this process, its terminal and its pipes.
            string command = "setsid mono " + Quote(Path.Combine(folder, "SqlServer.exe")) + " --port " + port + " --data " + Quote(data)
                + " --instance " + Quote(instance) + " --sa-password " + Quote(saPassword) + " > " + Quote(Path.Combine(data, "server.log")) + " 2>&1 < /dev/null &";
            ProcessStartInfo info = new ProcessStartInfo("/bin/sh", "-c \"" + command.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"");
            info.UseShellExecute = false;
            using (Process shell = Process.Start(info))
                shell.WaitForExit();

            for (int i = 0; i < 120; i++)
            {
                if (Ready(instance))
                {
                    Console.WriteLine("Instance " + instance + " installed on port " + port + ".");
                    return 0;
                }
                Thread.Sleep(250);
            }
            Console.Error.WriteLine("Instance " + instance + " did not start; see " + Path.Combine(data, "server.log"));
            return 1;
        }

        // True when SSRP names a TCP port for the instance and that port accepts a connection.
        static bool Ready(string instance)
        {
            try
            {
                using (UdpClient udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 0)))
                {
                    udp.Client.ReceiveTimeout = 500;
                    byte[] request = Encoding.ASCII.GetBytes("\x04" + instance + "\0");
                    udp.Send(request, request.Length, new IPEndPoint(IPAddress.Loopback, 1434));
                    IPEndPoint from = null;
                    byte[] reply = udp.Receive(ref from);
                    string[] fields = Encoding.ASCII.GetString(reply, 3, reply.Length - 3).Split(';');
                    int at = Array.IndexOf(fields, "tcp");
                    using (TcpClient tcp = new TcpClient())
                    {
                        tcp.Connect(IPAddress.Loopback, int.Parse(fields[at + 1]));
                        return true;
                    }
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        static string Quote(string text)
        {
            return "'" + text.Replace("'", "'\\''") + "'";
        }
    }
}
