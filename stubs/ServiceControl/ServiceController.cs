// Stands in for System.ServiceProcess.ServiceController (the Windows service control manager), whose Status
// Mono does not implement on Linux: only the members ServerManager calls. It runs the service assembly
// TORRELIOServer.exe from the program's folder with mono-service, which keeps the daemon's pid in a lock file;
// the service counts as running while that process lives.
using System;
using System.Diagnostics;
using System.IO;
using System.ServiceProcess;
using System.Threading;

namespace Server_Manager
{
    public class ServiceController
    {
        private const string ServiceAssembly = "TORRELIOServer.exe";
        private readonly string serviceName;

        public ServiceController(string name)
        {
            serviceName = name;
        }

        private string LockFile
        {
            get { return Path.Combine(Path.GetTempPath(), serviceName + ".lock"); }
        }

        // The pid from the lock file while that process lives (a zombie left unreaped counts as ended).
        private int ServicePid()
        {
            try
            {
                int pid;
                if (int.TryParse(File.ReadAllText(LockFile).Trim(), out pid))
                {
                    string stat = File.ReadAllText("/proc/" + pid + "/stat");
                    if (stat.Substring(stat.LastIndexOf(')') + 2, 1) != "Z")
                        return pid;
                }
            }
            catch (Exception)
            {
            }
            return 0;
        }

        public ServiceControllerStatus Status
        {
            get { return ServicePid() != 0 ? ServiceControllerStatus.Running : ServiceControllerStatus.Stopped; }
        }

        public void Start()
        {
            if (ServicePid() != 0)
                throw new InvalidOperationException("Cannot start service " + serviceName + ": it is already running.");
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            ProcessStartInfo info = new ProcessStartInfo("mono-service", "-l:" + LockFile + " -d:" + folder + " -n:" + serviceName + " " + Path.Combine(folder, ServiceAssembly));
            info.UseShellExecute = false;
            using (Process launcher = Process.Start(info))
                launcher.WaitForExit();
        }

        public void Stop()
        {
            int pid = ServicePid();
            if (pid == 0)
                throw new InvalidOperationException("Cannot stop service " + serviceName + ": it is not running.");
            using (Process kill = Process.Start(new ProcessStartInfo("kill", "-TERM " + pid) { UseShellExecute = false }))
                kill.WaitForExit();
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime end = DateTime.UtcNow + timeout;
            while (Status != desiredStatus)
            {
                if (DateTime.UtcNow >= end)
                    throw new System.ServiceProcess.TimeoutException("Time out has expired and the operation has not been completed.");
                Thread.Sleep(250);
            }
        }
    }
}
