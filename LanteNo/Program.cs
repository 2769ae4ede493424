/*
 * Runs as a Chrome native messaging host that serves one request per process run. Main calls
 * Initialize to prepare the log, settings, config file, RSA key and Chrome registry entry. It then
 * reads one length-prefixed JSON message from standard input, or a fixed message under the
 * debugger, and lets command-line arguments fill in or override parts of it. ProcessMessage
 * dispatches on the "text" field: it opens WinForms windows, scans folders or moves files, and
 * returns a reply that Main writes back in the same length-prefixed framing. Some branches write
 * their own reply and end the process with Environment.Exit, which skips Main's reply and its
 * final five-second wait.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using LanteNoDll.Models;
using System.Drawing;
using LanteNoLogger;
using LanteNo.Properties;
using Microsoft.Win32;
using LanteNoDll;

namespace LanteNo
{
    class Program
    {
        /// <summary>
        /// The tray icon most recently created by ProcessMessage or a notification helper. Main's
        /// finally block hides and disposes whichever icon is stored here when the run ends.
        /// </summary>
        private static NotifyIcon notificationIcon = null;
        /// <summary>
        /// Root folder for the key subfolder and for PathFiles.txt. The registry entry written in
        /// Initialize points Chrome to manifest.json in this folder.
        /// </summary>
        public static String baseDir = @"C:\Users\Public\LanteNo";

        /// <summary>
        /// Maps a file name reported back by the extension to one or more local paths. Each
        /// transfer-result command reloads it from PathFiles.txt before
        /// ConvertNomsFichiersToCheminsFichiers reads it.
        /// </summary>
        static Dictionary<String, List<String>> DicoNomFichierCheminsFichiers { get; set; } = new Dictionary<String, List<String>>();

        /// <summary>
        /// Raised when the process ends, including through the Environment.Exit calls in
        /// ProcessMessage, so those exits are logged too.
        /// </summary>
        static void CurrentDomain_ProcessExit(object sender, EventArgs e)
        {
            MyLogger.Info("ENDING...", true);
        }

        static void Initialize()
        {
            // The handler is registered before anything else so that every later exit path is
            // logged.
            AppDomain.CurrentDomain.ProcessExit += new EventHandler(CurrentDomain_ProcessExit);

            // creation du dossier log
            if (!Directory.Exists(LanteNoLogger.MyLogger.PATH_DIR_LOG))
                Directory.CreateDirectory(LanteNoLogger.MyLogger.PATH_DIR_LOG);

            // An empty log file is created if it is missing, because the FileInfo.Length check
            // below throws FileNotFoundException on a file that does not exist.
            if (!File.Exists(MyLogger.PATH_LOG))
                using (var txt = File.Create(MyLogger.PATH_LOG)) { }

            // read setting file
            string infoMessage = string.Empty;
            string errorMessage = string.Empty;
            // Any info or error text produced while reading the ini file comes back through the
            // two ref strings and is logged here.
            GlobalSettings.ReadLanteNoIniFile(ref infoMessage, ref errorMessage);
            if (!string.IsNullOrEmpty(errorMessage))
                MyLogger.Error(errorMessage);
            if (!string.IsNullOrEmpty(infoMessage))
                MyLogger.Info(infoMessage);


            // rotation log
            FileInfo fi = new FileInfo(MyLogger.PATH_LOG);
            // The threshold is 1 MiB (1,048,576 bytes). A 1,048,577-byte log is renamed to
            // PATH_LOG + ".1" and a fresh empty log is started, so at most two generations are
            // kept.
            if (fi.Length > 1048576L)
            {
                string fileLogOld = MyLogger.PATH_LOG + ".1";
                // File.Move throws if the destination already exists, so the previous ".1" file is
                // deleted first.
                if (File.Exists(fileLogOld))
                    File.Delete(fileLogOld);

                File.Move(MyLogger.PATH_LOG, fileLogOld);

                // creation du nouveau fichier log
                using (var txt = File.Create(MyLogger.PATH_LOG)) { }
            }

            // message de demarrage
            MyLogger.Info("Installing...");

            // Both calls must run before any form is created. SetCompatibleTextRenderingDefault
            // throws once a window exists, and every window in ProcessMessage is opened after this
            // point.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // Création du dossier key s'il n'existe pas.
            string dir = Path.Combine(baseDir, "key");
            if (!Directory.Exists(dir))
            {
                MyLogger.Info("Creating key folder...");
                Directory.CreateDirectory(dir);
            }

            if (!Directory.Exists(GlobalSettings.LOCAL_DATA))
            {
                MyLogger.Info("Creating directory in user local data...");
                Directory.CreateDirectory(GlobalSettings.LOCAL_DATA);
            }

            // An empty config file is created on a first run so ReadConfigFile has a file to read.
            if (!File.Exists(GlobalSettings.CONFIG_FILE))
            {
                MyLogger.Info("Creating config file...");
                using (var txt = File.Create(GlobalSettings.CONFIG_FILE)) { }
            }
            // ReadConfigFile has to run before ProcessMessage, which relies on the folder lists,
            // flags and counters loaded into GlobalSettings.
            GlobalSettings.ReadConfigFile();

            // The key pair is generated only when no public key exists. If generation fails, the
            // error is logged and startup continues without a key.
            if (!RsaClientCertificateManager.DoesPublicKeyExists())
            {
                try
                {
                    MyLogger.Info("Generating a RSA key-pair...");
                    RsaClientCertificateManager.GenerateRsaKey();
                    MyLogger.Info("RSA key-pair successfully created.");
                }
                catch (Exception ex)
                {
                    MyLogger.Error(ex);
                }
            }

            try
            {
                // Each level of the key path is created separately when it does not already exist,
                // ending with a key named after APP_NAME.
                if (!Utils.RegistryKeyExists("HKCU", "Software", "Google"))
                    Registry.CurrentUser.CreateSubKey(@"Software\\Google");

                if (!Utils.RegistryKeyExists("HKCU", "Software\\Google", "Chrome"))
                    Registry.CurrentUser.CreateSubKey(@"Software\\Google\\Chrome");

                if (!Utils.RegistryKeyExists("HKCU", "Software\\Google\\Chrome", "NativeMessagingHosts"))
                    Registry.CurrentUser.CreateSubKey(@"Software\\Google\\Chrome\\NativeMessagingHosts");

                if (!Utils.RegistryKeyExists("HKCU", "Software\\Google\\Chrome\\NativeMessagingHosts", GlobalSettings.APP_NAME))
                    Registry.CurrentUser.CreateSubKey(@"Software\\Google\\Chrome\\NativeMessagingHosts\\" + LanteNoDll.GlobalSettings.APP_NAME);

                // The default value (empty name) of this key is where Chrome looks on Windows for
                // the host's manifest path. It is rewritten on every run, so it keeps pointing at
                // manifest.json under baseDir.
                RegistryKey regKey = Registry.CurrentUser.OpenSubKey(@"Software\\Google\\Chrome\\NativeMessagingHosts\\" + LanteNoDll.GlobalSettings.APP_NAME, true);
                regKey.SetValue("", Path.Combine(baseDir, "manifest.json"), RegistryValueKind.String);
                regKey.Close();
                MyLogger.Info("Registry Key Chrome updated");
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
        }

        /// <summary>
        /// WinForms windows opened by ProcessMessage require a single-threaded apartment.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            MyLogger.Info("STARTING...");
            bool isForceOpenFenetreParametrage = false;
            // Only a single argument equal to "/p" forces the settings command. ProcessMessage
            // then ignores whatever command the message carried.
            if (args != null && args.Length == 1 && args[0] == "/p")
                isForceOpenFenetreParametrage = true;

            Initialize();

            try
            {
                JObject json;
                // With a debugger attached, a fixed message from ReadDebug replaces standard
                // input, so the program can be started from the IDE without Chrome.
                if (Debugger.IsAttached)
                    json = ReadDebug();
                else
                    json = Read();

                // A message that deserializes to null becomes an empty object, which
                // ProcessMessage treats as the empty command.
                if (json == null)
                    json = new JObject();

                // A "cmd=" argument supplies the command only when the message had none. A
                // "folders=" argument replaces the scanned folder list with its pipe-separated
                // entries, so folders=C:\a|C:\b gives two InfoFolder items.
                foreach (string arg in args)
                {
                    if (arg.ToLower().Contains("cmd=") && json["text"] == null)
                        json.Add("text", arg.Replace("cmd=", ""));
                    else if (arg.ToLower().Contains("folders="))
                    {
                        List<InfoFolder> list = new List<InfoFolder>();
                        foreach (string folder in arg.Replace("folders=", "").Split('|').ToList())
                            list.Add(new InfoFolder(folder));
                        GlobalSettings.folders = list;
                    }
                }
                // The string reply goes through the JToken overload of Write via the implicit
                // string conversion, so Chrome receives it as {"data":"..."}. Branches that call
                // Environment.Exit never return here.
                Write(ProcessMessage(json, isForceOpenFenetreParametrage));
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
            finally
            {
                try
                {
                    // The five-second wait gives any balloon tip time to display before the icon
                    // is hidden and disposed. It runs after every command that returns normally,
                    // including after an error.
                    Thread.Sleep(5000);
                    if (notificationIcon != null)
                    {
                        notificationIcon.Visible = false;
                        notificationIcon.Icon = null;
                        notificationIcon.Dispose();
                    }
                }
                catch { }
                
            }
        }

        /// <summary>
        /// Kills every other process whose name is exactly "LanteNo", sparing the current process
        /// by id. An exception ends the whole loop, because the catch sits outside it.
        /// </summary>
        private static void KillingOldProcesses()
        {
            try
            {
                MyLogger.Info("Killing processes...");
                var currentProcessId = Process.GetCurrentProcess().Id;
                var processes = Process.GetProcesses().Where(pr => pr.ProcessName == "LanteNo");
                foreach (Process process in processes)
                {
                    if (process.Id != currentProcessId)
                    {
                        MyLogger.Info("Killing process " + process.Id + "...");
                        process.Kill();
                        MyLogger.Info("done!");
                    }
                }
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
            finally
            {
                MyLogger.Info("Killing finished!");
            }
        }

        /// <summary>
        /// Returns the reply text for the command in data["text"]. The pairing, return-settings and
        /// transfer branches write their own JSON reply and exit instead.
        /// </summary>
        private static string ProcessMessage(JObject data, bool isForceOpenFenetreParametrage)
        {
            MyLogger.Info("Processing command...");

            // A missing or null "text" becomes "". Trimming lets " test " match "test", and the /p
            // flag overrides the command entirely.
            string cmd = data is not null && data["text"] is not null ? data["text"].Value<string>() ?? "" : "";

            cmd = cmd.Trim();
            if (isForceOpenFenetreParametrage)
                cmd = "settings";

            MyLogger.Info("Executing command: " + (string.IsNullOrEmpty(cmd) ? "NO COMMAND" : cmd));

            switch (cmd)
            {
                case "unpairing_secom":

                    // Unpairing clears the server URL, user email and pairing date, then persists
                    // them to the config file.
                    LanteNoDll.GlobalSettings.UrlServerSeo = "";
                    LanteNoDll.GlobalSettings.EmailUserSeo = "";
                    LanteNoDll.GlobalSettings.DateCreationAppairage = "";
                    LanteNoDll.GlobalSettings.UpdateConfigFile();
                    return "OK";

                case "pairing_secom":

                    // The pairing window receives url_seo and user_seo from the message. When it
                    // closes, its jsonInfo is written as the reply and the process exits with code
                    // 0. On an exception the window is closed and "" is returned, which Main sends
                    // as {"data":""}.
                    WindowPairingSuiteEntreprise window = null;
                    try
                    {
                        string url = data is not null && data["url_seo"] is not null ? data["url_seo"].Value<string>() ?? "" : "";
                        string userEmail = data is not null && data["user_seo"] is not null ? data["user_seo"].Value<string>() ?? "" : "";

                        window = new WindowPairingSuiteEntreprise(url, userEmail);
                        // Each window is made visible once loaded. Application.Run blocks until
                        // the window closes, so the code after it sees the window's final state.
                        window.Load += (sender, e) => (sender as WindowPairingSuiteEntreprise).Visible = true;
                        Application.Run(window);
                        
                        Write(window.jsonInfo);


                        Environment.Exit(0);
                    }
                    catch (Exception ex)
                    {
                        MyLogger.Error(ex);
                        if (window != null)
                            window.Close();
                    }
                    
                    return "";

                case "settings":

                    WindowParametrage windowParametrage = new WindowParametrage();
                    windowParametrage.Load += (sender, e) => (sender as WindowParametrage).Visible = true;
                    Application.Run(windowParametrage);
                    // After the settings window closes, the possibly edited folder list is
                    // rescanned, and the count of new files becomes the reply.
                    int newFilesCount = Utils.GetNewFilesToSend(GlobalSettings.folders);
                    ShowNotifWindowFileToSend(newFilesCount);
                    return newFilesCount.ToString();

                case "parametrage_retour":

                    // Returns NO_FOLDER when there are no return folders. Otherwise a JObject is
                    // written, which picks the unwrapped Write overload, so its fields sit at the
                    // top level. fileType joins the short types with semicolons, so types A and B
                    // give "A;B".
                    if (GlobalSettings.foldersRetour == null || GlobalSettings.foldersRetour.Count == 0)
                        return "NO_FOLDER";

                    JObject dataRetour = new JObject
                    {
                        ["fileType"] = string.Join(";", GlobalSettings.foldersRetour.Select(x => x.TypeFichierShort)),
                        ["dateLastRecuperation"] = GlobalSettings.DateDerniereRecuperation
                    };
                    Write(dataRetour);
                    Environment.Exit(0);
                    return "";

                case "facture_fournisseur":

                    // The invoice feature is switched on and saved before the folder check. Even a
                    // NO_FOLDER_TO_SCAN reply therefore leaves it enabled.
                    if (!GlobalSettings.isFactureEnabled)
                    {
                        GlobalSettings.isFactureEnabled = true;
                        GlobalSettings.UpdateConfigFile();
                    }

                    if (LanteNoDll.GlobalSettings.foldersFacFourn.Count == 0)
                    {
                        MyLogger.Error("No facture folder to scan");
                        return "NO_FOLDER_TO_SCAN";
                    }

                    int newFactFournisseurFilesCount = Utils.GetNewFilesToSend(LanteNoDll.GlobalSettings.foldersFacFourn);
                    MyLogger.Info($"{newFactFournisseurFilesCount} factures found");
                    // A balloon appears only when the count is positive and differs from the last
                    // count notified. The reply is the count as text.
                    ShowNotifWindowFactureToSend(newFactFournisseurFilesCount);
                    return newFactFournisseurFilesCount.ToString();

                case "facture_client":
                    // Same flow as the supplier-invoice command, but it scans the client-invoice
                    // folders.
                    if (!GlobalSettings.isFactureEnabled)
                    {
                        GlobalSettings.isFactureEnabled = true;
                        GlobalSettings.UpdateConfigFile();
                    }
                    if (LanteNoDll.GlobalSettings.foldersFacClient.Count == 0)
                    {
                        MyLogger.Error("No facture folder to scan");
                        return "NO_FOLDER_TO_SCAN";
                    }
                    int newFactClientFilesCount = Utils.GetNewFilesToSend(LanteNoDll.GlobalSettings.foldersFacClient);
                    MyLogger.Info($"{newFactClientFilesCount} factures found");
                    ShowNotifWindowFactureToSend(newFactClientFilesCount);
                    return newFactClientFilesCount.ToString();

                case "save_zip":
                    // The "zip" field, or "" when absent, is handed to the download window. The
                    // reply is OK however the window closes.
                    string zip = data is not null && data["zip"] is not null ? data["zip"].Value<string>() ?? "" : "";
                    WindowDownloadZip windowDownloadZip = new WindowDownloadZip(zip);
                    windowDownloadZip.Load += (sender, e) => (sender as WindowDownloadZip).Visible = true;
                    Application.Run(windowDownloadZip);
                    return "OK";

                case "zip_files":

                    // ON LANCE LA FENETRE POUR AFFICHER LA VALIDATION DES FICHIERS
                    if (GlobalSettings.folders.Count == 0)
                        return "NO_FOLDER_TO_SCAN";

                    // The transfer window works through the given folders. After it closes, its
                    // resultZipping value becomes the reply.
                    WindowFilesTransfer windowFilesTransfer = new WindowFilesTransfer(GlobalSettings.folders);
                    windowFilesTransfer.Load += (sender, e) => (sender as WindowFilesTransfer).Visible = true;
                    Application.Run(windowFilesTransfer);
                    return windowFilesTransfer.resultZipping;

                case "zip_facture_fourn":
                    if (GlobalSettings.foldersFacFourn.Count == 0)
                        return "NO_FOLDER_TO_SCAN";
                    // Same window as zip_files, but fed with the supplier-invoice folders.
                    WindowFilesTransfer windowFacturesFourn = new WindowFilesTransfer(GlobalSettings.foldersFacFourn);
                    windowFacturesFourn.Load += (sender, e) => (sender as WindowFilesTransfer).Visible = true;
                    Application.Run(windowFacturesFourn);
                    return windowFacturesFourn.resultZipping;

                case "zip_facture_client":
                    if (GlobalSettings.foldersFacClient.Count == 0)
                        return "NO_FOLDER_TO_SCAN";
                    // Same window as zip_files, but fed with the client-invoice folders.
                    WindowFilesTransfer windowFacturesClient = new WindowFilesTransfer(GlobalSettings.foldersFacClient);
                    windowFacturesClient.Load += (sender, e) => (sender as WindowFilesTransfer).Visible = true;
                    Application.Run(windowFacturesClient);
                    return windowFacturesClient.resultZipping;

                case "new_files":
                    if (GlobalSettings.folders.Count == 0)
                        return "NO_FOLDER_TO_SCAN";

                    // Scans without opening a window. The balloon follows the same count rule as
                    // after the settings window.
                    int newFilesToSendCount = Utils.GetNewFilesToSend(GlobalSettings.folders);
                    ShowNotifWindowFileToSend(newFilesToSendCount);
                    return newFilesToSendCount.ToString();

                case "restorebak":
                    
                    // Returns ERROR_RESTORING_BAK_FILES when Utils.RestoreBakFiles reports failure
                    // for the scanned folders.
                    if (!Utils.RestoreBakFiles(GlobalSettings.folders))
                        return "ERROR_RESTORING_BAK_FILES";
                    return "OK";

                case "transfer":

                    // "zips" is a relative path, so it resolves against the process's current
                    // directory, not baseDir.
                    string[] files = Directory.GetFiles("zips");

                    if (files == null || files.Length == 0)
                        return "ERROR_NO_ZIP_FOUND";

                    try
                    {
                        // Each request sends one zip, the first in ordinal name order. The file is
                        // deleted after reading, so the next request gets the next one. nbTotal
                        // counts the files present before deletion: with three zips, the calls
                        // report 3, 2 and 1, and only the last reports isFinished true.
                        string zipPath = files.OrderBy(f => f, StringComparer.Ordinal).First();
                        MyLogger.Info("Reading all file " + zipPath);
                        byte[] zipBytes = File.ReadAllBytes(zipPath);

                        MyLogger.Info("Deleting file " + zipPath);
                        File.Delete(zipPath);
                        MyLogger.Info("File successfully deleted");

                        MyLogger.Info("Sending file " + zipPath + " (size " + Utils.GetSizeFile(zipBytes.Length, false) + ")");
                        string zipBase64 = Convert.ToBase64String(zipBytes);
                        // A JObject takes the unwrapped Write overload, and the process exits
                        // right after, so Main writes nothing more.
                        Write(new JObject
                        {
                            ["filename"] = Path.GetFileName(zipPath),
                            ["fileB64"] = zipBase64,
                            ["nbTotal"] = files.Length,
                            ["isFinished"] = (files.Length == 1)
                        });
                        Environment.Exit(0);
                    }
                    catch (Exception ex)
                    {
                        MyLogger.Error(ex);
                    }
                    
                    // Reached only when reading, deleting or writing the zip throws.
                    return "ERROR_SENDING_FILE";

                case "test":

                    return "OK";

                case "version":

                    return Utils.GetVersionAssembly();

                case "update":

                    // The "version" field is compared to the assembly version by exact string
                    // equality. Any difference starts the update and replies OK.
                    string version = data is not null && data["version"] is not null ? data["version"].Value<string>() ?? "" : "";
                    if (Utils.GetVersionAssembly().Equals(version))
                        return "UPDATE_NO_AVAILABLE";
                    MyLogger.Info("Starting auto update...");
                    Utils.StartUpdate();
                    return "OK";

                // help and log fall through to the same help window.
                case "help":

                case "log":
                    WindowHelp windowHelp = new WindowHelp();
                    windowHelp.Load += (sender, e) => (sender as WindowHelp).Visible = true;
                    Application.Run(windowHelp);
                    return "OK";

                // exit, quit and close only reply EXIT; nothing else is done here.
                case "exit":

                case "quit":

                case "close":

                    return "EXIT";

                case "transfer_completed":

                    {
                        // The name-to-path map is reloaded from disk, the semicolon-separated
                        // names are split with empty entries dropped, then the names are mapped to
                        // paths and those files are backed up.
                        GetDicoNomFichierCheminsFichiers();

                        string strFichiers = data is not null && data["files"] is not null ? data["files"].Value<string>() ?? "" : "";
                        List<string> fichiers = strFichiers.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                        ConvertNomsFichiersToCheminsFichiers(ref fichiers);
                        WindowFilesTransfer.BackupFilesAfterTransfer(fichiers.ToArray());

                        return "OK";
                    }

                case "transfer_facture_fourn_completed":
                case "transfer_facture_client_completed":

                    {
                        GetDicoNomFichierCheminsFichiers();

                        // Each entry is Base64 of a UTF-8 file name. Decoded names are
                        // deduplicated in first-seen order, so entries X;Y;X give two names.
                        string strFacturesSucceeded = data is not null && data["files"] is not null ? data["files"].Value<string>() ?? "" : "";
                        List<string> facturesSucceeded = strFacturesSucceeded.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                        List<string> factures = new List<string>();
                        foreach (string filenameEncoded64 in facturesSucceeded)
                        {
                            var filenameDecoded = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(filenameEncoded64));
                            if (!factures.Contains(filenameDecoded))
                                factures.Add(filenameDecoded);
                        }
                        facturesSucceeded = factures;

                        // An empty list skips the after-upload action but still replies OK.
                        if (facturesSucceeded != null && facturesSucceeded.Any())
                        {
                            // Transformer les noms des factures en chemin d'accéss
                            ConvertNomsFichiersToCheminsFichiers(ref facturesSucceeded);
                            // The command name selects whether the supplier or the client
                            // after-upload action and target folder apply.
                            if (cmd == "transfer_facture_fourn_completed")
                                WindowFilesTransfer.TransfertFactureSucceeded(facturesSucceeded, GlobalSettings.actionAfterUploadFacFourn, GlobalSettings.folderAfterUploadFacFourn);
                            else
                                WindowFilesTransfer.TransfertFactureSucceeded(facturesSucceeded, GlobalSettings.actionAfterUploadFacClient, GlobalSettings.folderAfterUploadFacClient);
                        }

                        return "OK";
                    }

                case "transfer_facture_fourn_failed":
                case "transfer_facture_client_failed":

                    {
                        GetDicoNomFichierCheminsFichiers();

                        // Same decoding and deduplication as the succeeded case. The raw list and
                        // each decoded name are also logged.
                        string strFacturesFailed = data is not null && data["files"] is not null ? data["files"].Value<string>() ?? "" : "";
                        MyLogger.Info($"strFacturesFailed = {strFacturesFailed}");
                        List<string> facturesFailed = strFacturesFailed.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                        List<string> factures = new List<string>();
                        foreach (string filenameEncoded64 in facturesFailed)
                        {
                            var filenameDecoded = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(filenameEncoded64));
                            if (!factures.Contains(filenameDecoded))
                                factures.Add(filenameDecoded);
                        }
                        facturesFailed = factures;
                        foreach(string f in facturesFailed)
                            MyLogger.Info($"FactureFailed = {f}");

                        if (facturesFailed != null && facturesFailed.Any())
                        {
                            // Transformer les noms des factures en chemin d'accéss
                            ConvertNomsFichiersToCheminsFichiers(ref facturesFailed);
                            // The command name selects whether the supplier or the client settings
                            // apply to the failed invoices.
                            if (cmd == "transfer_facture_fourn_failed")
                                WindowFilesTransfer.TransfertFactureFailed(facturesFailed, GlobalSettings.actionAfterUploadFacFourn, GlobalSettings.folderAfterUploadFacFourn);
                            else
                                WindowFilesTransfer.TransfertFactureFailed(facturesFailed, GlobalSettings.actionAfterUploadFacClient, GlobalSettings.folderAfterUploadFacClient);
                        }

                        return "OK";
                    }

                case "transfer_failed":

                    {
                        // Same name-to-path conversion as transfer_completed, but the files are
                        // renamed as errors instead of backed up.
                        GetDicoNomFichierCheminsFichiers();
                        
                        string strFichiers = data is not null && data["files"] is not null ? data["files"].Value<string>() ?? "" : "";
                        List<string> fichiers = strFichiers.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                        ConvertNomsFichiersToCheminsFichiers(ref fichiers);
                        WindowFilesTransfer.RenameFilesErrAfterTransfer(fichiers.ToArray());

                        return "OK";
                    }

                case "":

                    // An empty command shows a two-second "success" balloon. The icon is kept in
                    // notificationIcon so Main's finally block can remove it if the balloon has
                    // not closed yet.
                    notificationIcon = new NotifyIcon();
                    notificationIcon.Visible = true;
                    notificationIcon.Icon = SystemIcons.Application;
                    // The application's own icon replaces the system icon set on the line above.
                    notificationIcon.Icon = Resources.lanteno1;
                    notificationIcon.BalloonTipClosed += (sender, e) => {
                        NotifyIcon icon = (NotifyIcon)sender;
                        icon.Visible = false;
                        icon.Dispose();
                    };
                    notificationIcon.BalloonTipText = "Exécuté avec succès";
                    notificationIcon.BalloonTipTitle = "LanteNo";
                    notificationIcon.ShowBalloonTip(2000);
                    notificationIcon.BalloonTipClosed += (sender, e) => {
                        NotifyIcon icon = (NotifyIcon)sender;
                        icon.Visible = false;
                        icon.Dispose();
                    };
                    return "";

                default:

                    // Any other command is logged, and the same text is returned as the reply.
                    MyLogger.Info("INVALID COMMAND");
                    return "INVALID COMMAND";
            }
        }

        /// <summary>
        /// Shows a balloon only when the count is positive and differs from lastNbNewFiles. For
        /// example, with a stored 3, a count of 3 shows nothing, while 4 shows "4 nouveaux flux…"
        /// and stores 4. A count of 1 uses the singular text.
        /// </summary>
        private static void ShowNotifWindowFileToSend(int nbNewFiles)
        {
            if (nbNewFiles > 0 && GlobalSettings.lastNbNewFiles != nbNewFiles)
            {
                notificationIcon = new NotifyIcon();
                notificationIcon.Visible = true;
                notificationIcon.Icon = SystemIcons.Application;
                notificationIcon.ShowBalloonTip(5000, "LanteNo", nbNewFiles > 1 ? nbNewFiles + " nouveaux flux disponibles pour l'envoi" : "Un nouveau flux disponible pour l'envoi", ToolTipIcon.Info);
                notificationIcon.BalloonTipClosed += (sender, e) => {
                    NotifyIcon icon = (NotifyIcon)sender;
                    icon.Visible = false;
                    icon.Dispose();
                };
                // The shown count and today's date are saved, so a later run with the same count
                // stays silent.
                GlobalSettings.lastNbNewFiles = nbNewFiles;

                GlobalSettings.lastNotification = DateTime.Now.Date;

                GlobalSettings.UpdateConfigFile();
            }
        }

        /// <summary>
        /// Same rule as ShowNotifWindowFileToSend, with its own counter lastNbNewFactures but the
        /// same lastNotification date.
        /// </summary>
        private static void ShowNotifWindowFactureToSend(int nbNewFactures)
        {
            if (nbNewFactures > 0 && GlobalSettings.lastNbNewFactures != nbNewFactures)
            {
                notificationIcon = new NotifyIcon();
                notificationIcon.Visible = true;
                notificationIcon.Icon = SystemIcons.Application;
                notificationIcon.ShowBalloonTip(5000, "LanteNo", nbNewFactures > 1 ? nbNewFactures + " nouvelles factures disponibles pour l'envoi" : "Une nouvelle facture disponible pour l'envoi", ToolTipIcon.Info);
                notificationIcon.BalloonTipClosed += (sender, e) => {
                    NotifyIcon icon = (NotifyIcon)sender;
                    icon.Visible = false;
                    icon.Dispose();
                };
                GlobalSettings.lastNbNewFactures = nbNewFactures;

                GlobalSettings.lastNotification = DateTime.Now.Date;

                GlobalSettings.UpdateConfigFile();
            }
        }

        /// <summary>
        /// Native messaging input is a 4-byte length in the machine's byte order followed by the
        /// message. BitConverter reads that same order, so on x86 the bytes 12 00 00 00 mean 18
        /// bytes follow. Any exception is logged and yields an empty object, which runs the empty
        /// command.
        /// </summary>
        private static JObject Read()
        {
            try
            {
                MyLogger.Info("Reading data...");
                Stream stdin = Console.OpenStandardInput();
                int length = 0;

                byte[] bytes = new byte[4];
                ReadAll(stdin, bytes);
                length = BitConverter.ToInt32(bytes, 0);

                MyLogger.Info("Data length to read: " + length);
                string input = string.Empty;

                bytes = new byte[length];
                ReadAll(stdin, bytes);

                MyLogger.Info("Converting data...");
                // Only the first 100 characters are logged, to keep large messages out of the log.
                input += Encoding.Default.GetString(bytes);

                MyLogger.Info("DATA (" + input.Length + "): " + (input.Length > 100 ? input.Substring(0, 100) : input));

                return JsonConvert.DeserializeObject<JObject>(input);
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
            finally
            {
                MyLogger.Info("Reading done!");
            }
            return new JObject();
        }

        // A pipe hands a large message over in pieces: read until all bytes are in (or the input ends).
        private static void ReadAll(Stream stdin, byte[] bytes)
        {
            // If the input ends early, the rest of the buffer keeps its zero bytes.
            for (int n = 0, r; n < bytes.Length && (r = stdin.Read(bytes, n, bytes.Length - n)) > 0; n += r) { }
        }

        /// <summary>
        /// Reads all of standard input as text and logs its length and content, with no length
        /// framing.
        /// </summary>
        private static void TestRead()
        {
            try
            {
                MyLogger.Info("Reading test data...");
                using (StreamReader reader = new StreamReader(Console.OpenStandardInput()))
                {
                    string text = reader.ReadToEnd();
                    MyLogger.Info("DATA: " + text.Length.ToString() + " bytes");
                    MyLogger.Info(text);
                }
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
            finally
            {
                MyLogger.Info("Reading test done!");
            }
        }

        /// <summary>
        /// Wraps the value as {"data": value}, serializes it without indentation as UTF-8, and
        /// writes a 4-byte little-endian length first. A 300-byte body is preceded by 2C 01 00 00.
        /// String arguments reach this overload through JToken's implicit conversion.
        /// </summary>
        private static void Write(JToken data)
        {
            JObject json = new JObject();
            json["data"] = data;

            var bytes = Encoding.UTF8.GetBytes(json.ToString(Formatting.None));

            var stdout = Console.OpenStandardOutput();
            stdout.WriteByte((byte)((bytes.Length >> 0) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 8) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 16) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 24) & 0xFF));
            stdout.Write(bytes, 0, bytes.Length);
            stdout.Flush();
        }

        /// <summary>
        /// Writes the object itself, not wrapped under "data", with the same framing. A null object
        /// is sent as {}.
        /// </summary>
        private static void Write(JObject json)
        {
            if (json == null)
                json = new JObject();
            var bytes = Encoding.UTF8.GetBytes(json.ToString(Formatting.None));

            var stdout = Console.OpenStandardOutput();
            stdout.WriteByte((byte)((bytes.Length >> 0) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 8) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 16) & 0xFF));
            stdout.WriteByte((byte)((bytes.Length >> 24) & 0xFF));
            stdout.Write(bytes, 0, bytes.Length);
            stdout.Flush();
        }

        /// <summary>
        /// Supplies a fixed zip_files message when a debugger is attached. To debug another
        /// command, edit the literal.
        /// </summary>
        private static JObject ReadDebug()
        {
            try
            {
                string input = "{\"text\":\"zip_files\"}";

                MyLogger.Info("Converting data...");
                MyLogger.Info("DATA (" + input.Length + "): " + (input.Length > 100 ? input.Substring(0, 100) : input));

                if (!string.IsNullOrEmpty(input))
                    MyLogger.Info(input);

                return JsonConvert.DeserializeObject<JObject>(input);
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
            finally
            {
                MyLogger.Info("Reading done!");
            }
            return new JObject();
        }

        /// <summary>
        /// The map is reset before reading, so a missing or unreadable PathFiles.txt leaves an
        /// empty map instead of a stale one. The file holds a JSON object from names to path lists.
        /// </summary>
        private static void GetDicoNomFichierCheminsFichiers()
        {
            try
            {
                DicoNomFichierCheminsFichiers = new Dictionary<String, List<String>>();
                String filePathToRead = Path.Combine(baseDir, "PathFiles.txt");

                if (!File.Exists(filePathToRead))
                    return;

                DicoNomFichierCheminsFichiers = JsonConvert.DeserializeObject<Dictionary<String, List<String>>>(File.ReadAllText(filePathToRead));
                return;
            }
            catch (Exception ex) 
            {
                MyLogger.Error("GetDicoNomFichierCheminsFichiers " + ex.Message + " " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Replaces each name that has an entry in the map with all of its paths, and keeps unknown
        /// names as they are. With a.zip mapped to [p1, p2], the list [a.zip, b.pdf] becomes [p1,
        /// p2, b.pdf].
        /// </summary>
        private static void ConvertNomsFichiersToCheminsFichiers(ref List<String> nomsFichiers)
        {
            try
            {
                // An empty or null map, which includes a PathFiles.txt that held JSON null, leaves
                // the list untouched.
                if (DicoNomFichierCheminsFichiers == null || DicoNomFichierCheminsFichiers.Count == 0)
                    return;

                if (nomsFichiers == null || nomsFichiers.Count == 0)
                    return;

                List<String> cheminsFichiers = new List<String>();
                bool atLeastOneFileInDico = false;
                for (int i = 0; i < nomsFichiers.Count; i++)
                {
                    String nomFichier = nomsFichiers.ElementAt(i);
                    if (DicoNomFichierCheminsFichiers.ContainsKey(nomFichier))
                    {
                        atLeastOneFileInDico = true;
                        cheminsFichiers.AddRange(DicoNomFichierCheminsFichiers[nomFichier]);
                    }
                    else
                        cheminsFichiers.Add(nomFichier);
                }
                
                // When no name matched, the caller's list is kept as is. Because the assignment is
                // the last step, an exception also leaves the list unchanged.
                if (!atLeastOneFileInDico)
                    return;

                nomsFichiers = cheminsFichiers;
            }
            catch(Exception ex)
            {
                MyLogger.Error(String.Format("TranslateNomsFichiersToCheminsFichiers [nomsFichiers:{0}] {1} {2}", nomsFichiers, ex.Message, ex.StackTrace));
            }
        }
    }
}
