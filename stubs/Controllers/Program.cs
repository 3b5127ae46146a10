// Stands in for the door controllers (devices) that the service drives: one simulated controller per
// argument "type:port[:password]" on 127.0.0.1 (types 150/160 MelvezaOne 8/4 door, 100 Pico,
// 110 J series, 8 the 8000), plus "adaptor:port" for the network adaptor that a real device has on
// port 87, and "discovery" to answer the client's UDP device search (broadcasts: only inside a
// network namespace made for the run). Console lines (stdin) act at the doors: card <port> <door>
// <cardid>, rex, dps, status.
//   mono Controllers.exe 150:3001 160:3002:password 100:3003 110:3004 8:3005 adaptor:87
using System;
using System.Threading;

namespace ControllerStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length == 0)
            {
                Console.Error.WriteLine("usage: Controllers.exe type:port[:password] ... [adaptor:port] [discovery]");
                return 2;
            }
            var host = new ControllerHost();
            host.Output += text => Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") + " " + text);
            try
            {
                foreach (string a in args)
                {
                    string[] p = a.Split(new[] { ':' }, 3);
                    if (p[0] == "discovery") host.StartDiscovery();
                    else if (p[0] == "adaptor") host.AddAdaptor(int.Parse(p[1]));
                    else host.Add(p[0], int.Parse(p[1]), p.Length > 2 ? p[2] : "");
                }
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine("cannot start: " + ex.Message);
                host.Dispose();
                return 1;
            }
            string line;
            while ((line = Console.ReadLine()) != null)
            {
                if (line.Trim() == "quit") break;
                string reply = host.Execute(line);
                if (reply.Length > 0) Console.WriteLine(reply);
            }
            if (line == null) Thread.Sleep(Timeout.Infinite);   // no console: run until killed
            host.Dispose();
            return 0;
        }
    }
}
