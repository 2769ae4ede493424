/*
 * Windows helper routines for the client program: checking for a service, counting and restoring
 * files in the configured scan folders, formatting byte counts, probing the registry, emptying a
 * local zip folder, reading the assembly version, and starting an installer. The methods share no
 * state and can be called in any order. Each folder-based method works through a list of
 * InfoFolder entries, reading each entry's Path (and, for counting, its Pattern). StartUpdate ends
 * the running process once the installer has been launched.
 */
using Microsoft.Win32;
using System;
using System.Linq;
using System.Net;
using System.ServiceProcess;

namespace LanteNo
{
    /// <summary>
    /// Classe utilitaire.
    /// </summary>
    public static class Utils
    {
        /// <summary>
        /// Contrôle existence service windows.
        /// </summary>
        /// <param name="serviceName">Nom service</param>
        /// <param name="machineName">Nom machine</param>
        public static bool DoesServiceExist(string serviceName, string machineName = null)
        {
            // A null or empty machine name falls back to the local machine, so the default
            // argument queries the local service list.
            if (string.IsNullOrEmpty(machineName))
            {
                machineName = Environment.MachineName;
            }
            // The match is an exact, case-sensitive comparison on ServiceName, so a service's
            // display name will not match.
            return ServiceController.GetServices(machineName).FirstOrDefault(s => s.ServiceName == serviceName) != null;
        }

        /// <summary>
        /// Récupère le nombre de nouveaux fichiers à envoyer.
        /// </summary>
        /// <returns>Nombre total de fichiers trouvés.</returns>
        public static int GetNewFilesToSend(System.Collections.Generic.List<LanteNoDll.Models.InfoFolder> foldersToScan)
        {
            // An empty list returns 0 without calling GetNewFilesFromDirectory.
            if (foldersToScan.Count == 0)
            {
                return 0;
            }

            int count = 0;

            foreach (var infos in foldersToScan)
            {
                // The total is the sum of the counts returned for each entry's path and pattern.
                count += LanteNoDll.GlobalSettings.GetNewFilesFromDirectory(infos.Path, infos.Pattern);
            }

            return count;
        }

        /// <summary>
        /// Supprimer l'extension .bak des fichiers.
        /// </summary>
        /// <returns>Vrai si le traitement s'est effectué correctement</returns>
        public static bool RestoreBakFiles(System.Collections.Generic.List<LanteNoDll.Models.InfoFolder> foldersToScan)
        {
            // Declared outside the try so that both the success path and the failure path can log
            // how many files were renamed before any exception.
            int count = 0;
            try
            {
                foreach (var infos in foldersToScan)
                {
                    // Folders that do not exist are skipped without error.
                    if (System.IO.Directory.Exists(infos.Path))
                    {
                        // Only the folder's top-level files are listed, so .bak files in
                        // subfolders stay untouched.
                        string[] fileList = System.IO.Directory.GetFiles(infos.Path);

                        foreach (string file in fileList)
                        {
                            // The extension is lower-cased first, so "report.txt.BAK" has
                            // extension ".BAK", which becomes ".bak" and matches.
                            if (System.IO.Path.GetExtension(file).ToLower().Equals(".bak"))
                            {
                                // Drops the last four characters (".bak"), so "a.txt.bak" becomes
                                // "a.txt". File.Move throws if that name already exists, which
                                // ends the whole loop in the catch below; earlier renames remain
                                // in place.
                                System.IO.File.Move(file, file.Substring(0, file.Length - 4));
                                count++;
                            }
                        }
                    }
                }

                LanteNoLogger.MyLogger.Info("Files renamed: " + count.ToString(), false);

                return true;
            }
            catch (Exception ex)
            {
                // The first exception stops processing of all remaining folders; the method then
                // logs the partial count and returns false.
                LanteNoLogger.MyLogger.Error(ex);
            }

            LanteNoLogger.MyLogger.Info("Files renamed: " + count.ToString(), false);
            return false;
        }

        /// <summary>
        /// Uses decimal thousands and integer division, so results are truncated: 999999 gives "999
        /// Kb" and 1500000 gives "1 Mb". Any size below 1000, including 0 or a negative size, gives
        /// " 1 Kb" with a leading space.
        /// </summary>
        public static string GetSizeFile(long size, bool isFrench = false)
        {
            if (size < 1000)
                return isFrench ? " 1 Ko" : " 1 Kb";

            if (size < 1000 * 1000)
                return (size / 1000).ToString() + (isFrench ? " Ko" : " Kb");

            return (size / 1000 / 1000).ToString() + (isFrench ? " Mo" : " Mb");
        }

        public static bool RegistryKeyExists(string hive_HKLM_or_HKCU, string registryRoot, string keyName)
        {
            RegistryKey rk;

            // The hive name is upper-cased, so "hklm" is accepted as well; any other value throws
            // InvalidOperationException.
            switch (hive_HKLM_or_HKCU.ToUpper())
            {
                case "HKLM":
                    // Opened read-only; OpenSubKey returns null when the path does not exist.
                    rk = Registry.LocalMachine.OpenSubKey(registryRoot, false);
                    break;
                case "HKCU":
                    rk = Registry.CurrentUser.OpenSubKey(registryRoot, false);
                    break;
                default:
                    throw new InvalidOperationException(@"parameter registryRoot must be either ""HKLM"" or ""HKCU""");
            }

            // A missing root path is reported as false rather than as an exception.
            if (rk == null)
                return false;

            // The child names are read before the key is closed; only direct children are checked,
            // with a case-sensitive comparison.
            string[] subKeyNames = rk.GetSubKeyNames();
            rk.Close();

            foreach (string subKeyName in subKeyNames)
            {
                if (subKeyName.Equals(keyName))
                {
                    return true;
                }
            }

            return false;
        }

        public static bool RegistryValueExists(string hive_HKLM_or_HKCU, string registryRoot, string valueName)
        {
            RegistryKey rk;

            switch (hive_HKLM_or_HKCU.ToUpper())
            {
                case "HKLM":
                    rk = Registry.LocalMachine.OpenSubKey(registryRoot, false);
                    break;
                case "HKCU":
                    rk = Registry.CurrentUser.OpenSubKey(registryRoot, false);
                    break;
                default:
                    throw new InvalidOperationException(@"parameter registryRoot must be either ""HKLM"" or ""HKCU""");
            }

            if (rk == null)
                return false;

            Object value;
            // The using block disposes the key as soon as the value has been read.
            using (rk)
                value = rk.GetValue(valueName);
            // A value that is missing, or whose string form is empty, counts as absent; for
            // example, an empty string value returns false.
            if (value == null || string.IsNullOrEmpty(value.ToString()))
                return false;

            return true;
        }

        public static void RemoveZipFiles()
        {
            // "zips" is relative to the current working directory; only the files directly inside
            // it are deleted, and subfolders are left as they are.
            if (System.IO.Directory.Exists("zips"))
            {
                string[] fileList = System.IO.Directory.GetFiles("zips");

                foreach (string file in fileList)
                {
                    System.IO.File.Delete(file);
                }
            }
        }

        /// <summary>
        /// Get Version LanteNo GUI.
        /// </summary>
        /// <returns>Version assembly LanteNo</returns>
        public static string GetVersionAssembly()
        {
            // Returns the version of the assembly that contains this class.
            return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// Démarrer mise à jour LanteNo.
        /// </summary>
        public static void StartUpdate()
        {
            // A random file name in the temp folder gives each run a fresh installer path.
            string pathInstaller = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName() + ".exe");

            // Reads the version of the installer in the current directory. If it matches, that
            // file is copied; otherwise a copy is downloaded. This call is outside the try, so a
            // failure here propagates without being logged.
            if (System.Diagnostics.FileVersionInfo.GetVersionInfo("LanteNoInstaller.exe").FileVersion.Equals("1.5.0.0"))
            {
                System.IO.File.Copy("LanteNoInstaller.exe", pathInstaller, true);
            }
            else
            {

                try
                {
                    string url = @"https://updates.example/lanteno/LanteNoInstaller.exe";

                    WebClient wc = new WebClient();
                    if (LanteNoDll.GlobalSettings.UrlProxy != null && LanteNoDll.GlobalSettings.UrlProxy != "")
                    {
                        wc.Proxy = new WebProxy(new Uri(string.Format(@"http://{0}:{1}", LanteNoDll.GlobalSettings.UrlProxy, LanteNoDll.GlobalSettings.PortProxy)));
                    }

                    // The whole installer is loaded into memory, then written out with a buffer
                    // size equal to its length.
                    byte[] dataByte = wc.DownloadData(url);

                    using (System.IO.FileStream fs = System.IO.File.Create(pathInstaller, dataByte.Length))
                    {
                        fs.Write(dataByte, 0, dataByte.Length);
                    }
                }
                catch (Exception ex)
                {
                    LanteNoLogger.MyLogger.Error("Update impossible : https://updates.example/lanteno/LanteNoInstaller.exe non joignable." + System.Environment.NewLine + ex.Message + System.Environment.NewLine + ex.StackTrace);
                    // Rethrown after logging, so the caller sees the failure and no installer is
                    // started.
                    throw;
                }
            }

            LanteNoLogger.MyLogger.Info("Lancement installeur : " + pathInstaller, false);

            System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo
            {
                FileName = pathInstaller,
                UseShellExecute = true
            });

            // Ends this process with code 0 right after launching the installer, so StartUpdate
            // never returns normally.
            Environment.Exit(0);
        }
    }
}
