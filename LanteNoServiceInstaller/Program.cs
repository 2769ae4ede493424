using System;
using System.Configuration.Install;
using System.IO;
using System.ServiceProcess;

namespace LanteNoServiceInstaller
{
    /// <summary>
    /// Installs LanteNoService.exe, which lies beside this program, as the Windows service "ServiceLanteNo"
    /// (through its ProjectInstaller) and starts it. The settings window of LanteNo starts this program.
    /// </summary>
    static class Program
    {
        static int Main()
        {
            try
            {
                string serviceExe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LanteNoService.exe");
                Console.WriteLine("Installing " + serviceExe + "...");
                ManagedInstallerClass.InstallHelper(new[] { serviceExe });
                new ServiceController("ServiceLanteNo").Start();
                Console.WriteLine("ServiceLanteNo installed and started.");
                return 0;
            }
            catch (Exception ex)
            {
                Console.WriteLine("ServiceLanteNo not installed: " + ex);
                return 1;
            }
        }
    }
}
