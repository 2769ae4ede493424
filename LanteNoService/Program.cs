/*
 * Entry point that either runs one synchronization as a console task or hosts the Windows service.
 * With "-TASK" as the first argument, in any letter case, the optional second argument becomes the
 * mode passed to SuiteEntrepriseManager.ExecuteSync, and the sync is framed by start and end
 * banners in the service log. Otherwise ServiceLanteNo is handed to the service control manager.
 * Both paths remove the desktop notification when they finish.
 */
using System;
using System.ServiceProcess;

namespace LanteNoService
{
    static class Program
    {
        static void Main(string[] args)
        {
            try
            {
                // Enables TLS 1.0, 1.1 and 1.2 for the whole process before any sync runs, so
                // every outgoing connection made later can negotiate one of them.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls
                                                                  | System.Net.SecurityProtocolType.Tls11
                                                                  | System.Net.SecurityProtocolType.Tls12;

                if (args != null && args.Length > 0  && args[0].ToUpper().Equals("-TASK"))
                {
                    LanteNoLogger.MyLogger.InfoService("STARTING TASK...");
                    string mode = args.Length > 1 ? args[1] : null;

                    LanteNoLogger.MyLogger.InfoService("");
                    LanteNoLogger.MyLogger.InfoService("======================================================");
                    LanteNoLogger.MyLogger.InfoService("DEBUT TACHE");
                    LanteNoLogger.MyLogger.InfoService("======================================================");

                    try
                    {
                        // A null mode is passed when only "-TASK" is given, the same value the
                        // service itself uses.
                        SuiteEntrepriseManager.ExecuteSync(mode);
                    }
                    catch (System.Exception ex)
                    {
                        // Caught here so that a failed sync still writes the closing banner.
                        LanteNoLogger.MyLogger.ErrorService("ERREUR TACHE > " + ex.Message + " " + ex.StackTrace);
                    }

                    LanteNoLogger.MyLogger.InfoService("======================================================");
                    LanteNoLogger.MyLogger.InfoService("FIN TACHE");
                    LanteNoLogger.MyLogger.InfoService("======================================================");
                    LanteNoLogger.MyLogger.InfoService("");
                }
                else
                {
                    LanteNoLogger.MyLogger.InfoService("STARTING SERVICE...");
                    // Blocks until the service stops, so the finally below runs after the service
                    // has ended.
                    ServiceBase.Run(new ServiceBase[] { new ServiceLanteNo() });
                }
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.InfoService("ERROR SERVICE static void Main(string[] args)");
                LanteNoLogger.MyLogger.InfoService(ex.Message);
            }
            finally
            {
                SuiteEntrepriseManager.RemoveDesktopNotification();
            }
        }
    }
}
