using System.ComponentModel;
using System.Configuration.Install;
using System.ServiceProcess;

namespace LanteNoService
{
    /// <summary>
    /// Registers LanteNoService.exe as the Windows service "ServiceLanteNo", started with Windows under the
    /// local system account; LanteNoServiceInstaller.exe runs it.
    /// </summary>
    [RunInstaller(true)]
    public class ProjectInstaller : Installer
    {
        public ProjectInstaller()
        {
            Installers.Add(new ServiceProcessInstaller { Account = ServiceAccount.LocalSystem });
            Installers.Add(new ServiceInstaller { ServiceName = "ServiceLanteNo", DisplayName = "LanteNo", StartType = ServiceStartMode.Automatic });
        }
    }
}
