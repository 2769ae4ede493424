/*
 * Runs a scheduled file synchronisation on a Windows machine. It finds one or more settings.config
 * files, loads each one into GlobalSettings, and then, depending on the requested sync type,
 * downloads return files, uploads outgoing folders and uploads supplier invoices in chunks. Every
 * server exchange follows the same pattern: a fresh AES key protects the payload, the key itself
 * goes through RsaSuiteEntrepriseCertificateManager.Encrypt, and the fields are posted as a
 * hand-built form body. Uploads copy the sources into a temp folder, zip them into baseDir, post
 * the zip, and then rename, move or delete each source according to the server's reply.
 * GlobalSettings and the single NotifyIcon field are static state shared by every call.
 */
using Ionic.Zip;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Management;
using System.Net;
using System.Reflection;
using System.Security.Principal;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using LanteNoDll;
using LanteNoDll.Models;
using LanteNoLogger;

namespace LanteNoService
{
    public class SuiteEntrepriseManager
    {
        /// <summary>
        /// Root folder for CHEMIN_SETTINGS_CONFIG.txt and for the temporary zips built by both
        /// upload paths. Those zips get random names and are deleted in finally or cleanup blocks.
        /// The field is public and not readonly, so other code can change it before a run.
        /// </summary>
        public static string baseDir = @"C:\Users\Public\LanteNo";
        /// <summary>
        /// Holds the latest balloon icon only. ShowDesktopNotification disposes the current one
        /// before creating another, so at most one balloon is shown at a time.
        /// </summary>
        private static NotifyIcon notificationIcon = null;

        /// <summary>
        /// typeSync picks which passes run. Null runs all three, "ALLER" only the outgoing upload,
        /// "RETOUR" only the download, and "FACFOURN" only the invoice upload; the match is
        /// case-sensitive. Any other value logs as unknown, and no pass runs for it because each
        /// pass tests for null or its exact name. The config files are still scanned, read and
        /// announced by a balloon.
        /// </summary>
        public static void ExecuteSync(string typeSync = null)
        {
            switch (typeSync)
            {
                case ("ALLER"):
                    MyLogger.SetFichierLog("ALLER");
                    MyLogger.InfoService("Synchronisation fichiers sens aller...");
                    break;
                case ("RETOUR"):
                    MyLogger.SetFichierLog("RETOUR");
                    MyLogger.InfoService("Synchronisation fichiers sens retour...");
                    break;
                case ("FACFOURN"):
                    MyLogger.SetFichierLog("FACFOURN");
                    MyLogger.InfoService("Synchronisation factures fournisseurs...");
                    break;
                // Both null and unknown values write to the TOUT log file. Only the message tells
                // them apart.
                default:
                    MyLogger.SetFichierLog("TOUT");
                    MyLogger.InfoService(typeSync == null ? "Synchronisation tout fichiers..." : "Synchronisation " + typeSync + " inconnue : aucun fichier synchronisé");
                    break;
            }

            MyLogger.InfoService("Scan fichiers config...");

            // *****************************
            // ***** CONFIG FILE SCAN FOR EACH USER
            // *****************************
            Dictionary<int, string> dicoConfigFilesToAnalyze = new Dictionary<int, string>();
            // Stays empty unless the pointer file exists and can be read. Empty sends the code
            // into the profile search further down.
            var settingsConfigPath = string.Empty;

            // Essai récupération chemin settings.config via fichier CHEMIN_SETTINGS_CONFIG
            try
            {
                string pathCheminSettingsConfig = Path.Combine(baseDir, "CHEMIN_SETTINGS_CONFIG.txt");
                if (File.Exists(pathCheminSettingsConfig))
                {
                    // The whole text of the pointer file is taken as the path without trimming.
                    // The file must therefore hold the path alone: a trailing newline or space
                    // makes File.Exists below return false, and the profile search takes over.
                    settingsConfigPath = File.ReadAllText(pathCheminSettingsConfig);
                }
            }
            catch (Exception ee)
            {
                MyLogger.ErrorService("ERROR_GETTING_CHEMIN_SETTINGS_CONFIG > " + ee.Message + " " + ee.StackTrace);
            }

            // Three outcomes are logged: pointer resolved, pointer set but target missing, or
            // pointer absent or empty. Only the first skips the disk search.
            bool settingsConfigFound = false;
            if (!string.IsNullOrEmpty(settingsConfigPath) && File.Exists(settingsConfigPath))
            {
                settingsConfigFound = true;
                MyLogger.InfoService("CHEMIN_SETTINGS_CONFIG=" + settingsConfigPath);
            }
            else if (!string.IsNullOrEmpty(settingsConfigPath) && !File.Exists(settingsConfigPath))
            {
                MyLogger.InfoService("CHEMIN_SETTINGS_CONFIG=" + settingsConfigPath + " mais fichier non trouvé ou inaccessible");
            }
            else
            {
                MyLogger.InfoService("CHEMIN_SETTINGS_CONFIG non renseigné");
            }

            if (settingsConfigFound)
            {
                // A pointer that resolves wins outright. It becomes the only entry, under key 1,
                // and no profile is searched.
                MyLogger.InfoService("CHEMIN_SETTINGS_CONFIG=" + settingsConfigPath + " => Ajout au dictionnaire");
                // Ajout du fichier trouvé en faisant référence au fichier CHEMIN_SETTINGS_CONFIG.txt si non vide et accessible
                dicoConfigFilesToAnalyze.Add(1, settingsConfigPath);
            }
            else
            {
                MyLogger.InfoService("CHEMIN_SETTINGS_CONFIG KO => Recherche sur le disque en parcourant les dossiers d'utilisateur");

                // Si non, parcours des dossiers des users windows pour retrouver le fichier settings.config
                List<string> users = new List<string>();
                ManagementObjectSearcher query = new ManagementObjectSearcher(new SelectQuery("Win32_UserProfile"));
                foreach (ManagementObject userProfile in query.Get())
                {
                    try
                    {
                        string username = new SecurityIdentifier(userProfile["SID"].ToString()).Translate(typeof(NTAccount)).ToString();
                        users.Add(username);
                    }
                    catch (Exception) { }
                }

                Dictionary<string, string> dicoPathAppData = new Dictionary<string, string>();
                foreach (string drive in Environment.GetLogicalDrives())
                {
                    string pathFind = string.Empty;
                    string pathAppData = string.Empty;
                    var driveLetter = drive.Split(':')[0];
                    foreach (string username in users)
                    {
                        try
                        {
                            // The account name must contain a backslash. Without one, splits[1]
                            // throws, the catch below logs it, and the loop moves on to the next
                            // account.
                            string[] splits = username.Split('\\');
                            string computerName = splits[0];
                            string userDir = splits[1];
                            pathAppData = string.Format(@"{0}:\Users\{1}\AppData\Local", driveLetter, userDir);
                            // The user.COMPUTER folder form is tried first. This is the name
                            // Windows gives a profile folder when the plain user name is already
                            // taken on that disk.
                            pathFind = string.Format(@"{0}:\Users\{1}\AppData\Local", driveLetter, userDir + '.' + computerName);
                            // At most one candidate is kept per account and drive. The dotted form
                            // wins when both exist.
                            if (Directory.Exists(pathFind))
                            {
                                // The key is the AppData\Local path, so two accounts resolving to
                                // one folder (the same short name in different domains) keep the
                                // first account. The second only logs a warning, so Add never
                                // throws on a duplicate.
                                if (!dicoPathAppData.ContainsKey(pathFind))
                                {
                                    dicoPathAppData.Add(pathFind, userDir);
                                }
                                else
                                {
                                    var existingUsername = dicoPathAppData[pathFind];
                                    MyLogger.WarningService("WRN_00_KEY_ALREADY_EXISTS [pathAppData:" + pathFind + "] pour [username:" + userDir + "] [existingUsername:" + existingUsername + "]");
                                }
                            }
                            else if (Directory.Exists(pathAppData))
                            {
                                if (!dicoPathAppData.ContainsKey(pathAppData))
                                {
                                    dicoPathAppData.Add(pathAppData, userDir);
                                }
                                else
                                {
                                    var existingUsername = dicoPathAppData[pathAppData];
                                    MyLogger.WarningService("WRN_01_KEY_ALREADY_EXISTS [pathAppData:" + pathAppData + "] pour [username:" + userDir + "] [existingUsername:" + existingUsername + "]");
                                }
                            }
                        }
                        catch (Exception eFindSettingsConfig)
                        {
                            MyLogger.ErrorService(eFindSettingsConfig);
                        }
                    }
                }

                // Keys start at 1 and only grow for files that exist. The keys therefore run 1..N
                // without gaps and match the [i/N] labels logged below and in the main loop.
                int idxSettingsConfig = 1;
                foreach (KeyValuePair<string, string> pair in dicoPathAppData)
                {
                    // Each AppData\Local folder is probed for settings.config inside the
                    // application's own subfolder. Folders without that file are dropped silently.
                    var configfileTmp = Path.Combine(pair.Key, "LanteNo", "settings.config");
                    if (File.Exists(configfileTmp))
                    {
                        dicoConfigFilesToAnalyze.Add(idxSettingsConfig, configfileTmp);
                        idxSettingsConfig++;
                    }
                }

                if (dicoConfigFilesToAnalyze.Count > 0)
                {
                    MyLogger.InfoService("");
                    MyLogger.InfoService("===================================");
                    MyLogger.InfoService(string.Format("{0} fichiers de configuration trouvés", dicoConfigFilesToAnalyze.Count));
                    foreach (KeyValuePair<int, string> pair in dicoConfigFilesToAnalyze)
                    {
                        // Label example: with three files the second logs as "[2/3] ", and with a
                        // single file it logs as "[1] ".
                        string idx = string.Format("[{0}/{1}] ", pair.Key, dicoConfigFilesToAnalyze.Count);
                        if (dicoConfigFilesToAnalyze.Count == 1)
                            idx = string.Format("[{0}] ", pair.Key);

                        MyLogger.InfoService(idx + dicoConfigFilesToAnalyze[pair.Key]);
                    }
                    MyLogger.InfoService("===================================");
                    MyLogger.InfoService("");
                }
                else
                {
                    // With no file found, the main loop below has nothing to iterate. The run ends
                    // after logging, with no transfer and no balloon.
                    MyLogger.ErrorService("Aucun fichier de configuration trouvé");
                }
            }

            // *****************************
            // ***** PARCOURS DES FICHIERS CONFIG TROUVES
            // *****************************
            MyLogger.InfoService(string.Format("Parcours des fichiers de config en cours ... ({0} entrées à parcourir)",
                                 dicoConfigFilesToAnalyze.Keys.Count));
            // index takes the dictionary key, which starts at 1, so the labels read [1/2] and
            // [2/2] rather than starting at zero.
            int index = 0;
            foreach (KeyValuePair<int, string> pair in dicoConfigFilesToAnalyze)
            {
                index = pair.Key;
                var configFile = pair.Value;
                // userAppData is the folder that holds this settings.config, not an account name.
                // Each transfer method AES-encrypts it and sends it as the userwin field, so the
                // server can tell configs apart by folder.
                var userAppData = Path.GetDirectoryName(pair.Value);
                MyLogger.Info(string.Format("[index:{0}] [fileConfig:{1}]", index, configFile), false);
                // Checked again because the file can vanish between the scan and this pass. A
                // missing file is skipped with no log beyond the index line above.
                if (File.Exists(configFile))
                {
                    string idx = string.Format("[{0}/{1}] ", index, dicoConfigFilesToAnalyze.Count);
                    if (dicoConfigFilesToAnalyze.Count == 1)
                        idx = string.Format("[{0}] ", index);
                    MyLogger.InfoService("");
                    MyLogger.InfoService(idx + "============================================");
                    MyLogger.InfoService(string.Format("{0}[Path:{1}] [User:{2}]", idx, pair.Key, pair.Value));
                    // CONFIG_FILE must be set before ReadConfigFile so that this file is the one
                    // read. Every GlobalSettings value used below comes from static state, and the
                    // next iteration rereads it: folder lists, server URL, proxy and after-upload
                    // actions.
                    GlobalSettings.CONFIG_FILE = configFile;
                    MyLogger.InfoService(idx + "Analyse " + configFile);
                    GlobalSettings.ReadConfigFile();
                    // This balloon covers the pass for this config and is removed at the end of
                    // the iteration. Any balloon a pass shows first replaces it, because
                    // ShowDesktopNotification disposes the current icon.
                    ShowDesktopNotification("Tâche planifiée en cours d'éxecution...", "Tâche LanteNo", ToolTipIcon.Info);

                    // The download pass runs for null or RETOUR. When no return folder is
                    // configured it only warns, because each downloaded file is routed by folder
                    // type and no folder would match.
                    if (typeSync == null || typeSync.Equals("RETOUR"))
                    {
                        #region TELECHARGEMENT FICHIERS

                        if (GlobalSettings.foldersRetour.Count == 0)
                        {
                            MyLogger.WarningService(idx + "Aucun dossier retour configuré");
                        }
                        else
                        {
                            MyLogger.InfoService(string.Format("{0}{1} dossiers à parcourir", idx, GlobalSettings.foldersRetour.Count));

                            foreach (InfoFolderRetour folderRetour in GlobalSettings.foldersRetour)
                            {
                                MyLogger.InfoService(idx + "- " + folderRetour.FolderName + " " + folderRetour.FolderPath + " " + folderRetour.TypeFichier + " " + folderRetour.TypeFichierShort);
                            }

                            MyLogger.InfoService(idx + "Lancement du téléchargement sens RETOUR");
                            // A null UrlServerSeo becomes an empty string. HttpWebRequest.Create
                            // then throws inside DownloadFichiers, which catches and logs the
                            // error, so the upload passes below still run.
                            DownloadFichiers(userAppData, GlobalSettings.foldersRetour, GlobalSettings.UrlServerSeo ?? "");
                        }

                        #endregion
                    }

                    // The outgoing upload runs only when outgoing folders exist and typeSync is
                    // null or ALLER.
                    if (GlobalSettings.folders.Count > 0)
                    {
                        if (typeSync == null || typeSync.Equals("ALLER"))
                        {
                            #region UPLOAD FICHIERS

                            if (GlobalSettings.folders.Count == 0)
                            {
                                MyLogger.WarningService(idx + "Aucun dossier sens aller configuré");
                            }
                            else
                            {
                                MyLogger.InfoService(String.Format("{0}{1} dossiers à parcourir :", idx, GlobalSettings.folders.Count));

                                foreach (InfoFolder folder in GlobalSettings.folders)
                                {
                                    MyLogger.InfoService(idx + "- " + folder.Path);
                                }
                                MyLogger.InfoService(idx + "Lancement de l'upload sens ALLER");
                                // All three passes receive the same server URL. Each upload method
                                // rewrites its GetFichiers part to reach its own endpoint.
                                UploadFichiers(userAppData, GlobalSettings.folders, GlobalSettings.actionAfterUpload, GlobalSettings.UrlServerSeo ?? "", idx);
                            }

                            #endregion
                        }
                    }

                    // The invoice pass runs only when invoice folders exist and typeSync is null
                    // or FACFOURN.
                    if (GlobalSettings.foldersFacFourn.Count > 0)
                    {
                        if (typeSync == null || typeSync.Equals("FACFOURN"))
                        {
                            #region UPLOAD FACTURES FOURNISSEUR

                            if (GlobalSettings.foldersFacFourn.Count == 0)
                            {
                                MyLogger.WarningService(idx + "Aucun dossier facture fournisseur configuré");
                            }
                            else
                            {
                                MyLogger.InfoService(String.Format("{0}{1} dossiers à parcourir :", idx, GlobalSettings.foldersFacFourn.Count));

                                foreach (InfoFolder folder in GlobalSettings.foldersFacFourn)
                                {
                                    MyLogger.InfoService(idx + "- " + folder.Path);
                                }

                                MyLogger.InfoService(idx + "Lancement de l'upload des factures fournisseur");
                                // Invoices use their own after-upload action,
                                // actionAfterUploadFacFourn. Their MOVE target is
                                // GlobalSettings.folderAfterUploadFacFourn, read inside the
                                // method.
                                UploadFactureFournisseur(userAppData, GlobalSettings.foldersFacFourn, GlobalSettings.actionAfterUploadFacFourn, GlobalSettings.UrlServerSeo ?? "", idx);
                            }

                            #endregion UPLOAD FACTURES FOURNISSEUR
                        }
                    }

                    // Takes down whatever balloon is current at the end of this config's pass.
                    RemoveDesktopNotification();
                }
            }
        }

        /// <summary>
        /// Asks the server for return files of the configured types and writes each one into every
        /// folder whose TypeFichierShort equals the file's Type or is "TOUS". The reply's Data is
        /// checked against SignatureSeo before it is decrypted with the AES key made for this
        /// request. Every exception, network or not, is caught and logged here, so ExecuteSync
        /// always goes on to the next pass.
        /// </summary>
        public static void DownloadFichiers(string userAppData, List<InfoFolderRetour> infos, string url = "")
        {
            try
            {
                // Allows TLS 1.0 through 1.2. The setting is global to ServicePointManager, so it
                // applies to every later request in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;

                MyLogger.InfoService("Generation AES key..");
                // A fresh key for each call. The reply is decrypted with this same key further
                // down, so request and response are tied to one call.
                var key = AesManager.GenerateKey();
                MyLogger.InfoService("Encrypting AES key..");
                string encryptedKey = RsaSuiteEntrepriseCertificateManager.Encrypt(key);
                // Types are joined with ';'. For example, folders of types A and B send "A;B"
                // (before encryption).
                string types = string.Join(";", infos.Select(x => x.TypeFichier).ToArray());
                string publicKeyB64 = RsaClientCertificateManager.ExportPublicKeyBase64();
                // Without a client public key the call stops before any network traffic. The
                // exception lands in the outer catch and is only logged.
                if (string.IsNullOrEmpty(publicKeyB64))
                    throw new Exception("Clé publique RSA absente : impossible de continuer la récupération des fichiers");

                MyLogger.InfoService("Encrypting data with AES..");
                var encryptedTypes = AesManager.EncryptStringToBytes_AesManaged(types, key);
                var encryptedPublicKey = AesManager.EncryptStringToBytes_AesManaged(publicKeyB64, key);
                var encryptedUserName = AesManager.EncryptStringToBytes_AesManaged(userAppData, key);

                byte[] signature = RsaClientCertificateManager.GetSignature("some data to sign");

                // Create the data to be sent
                string postData = "";
                // The base64 values go into the body without URL encoding. '+' is swapped for a
                // space because a form decoder reads a raw '+' as a space anyway, so the receiver
                // can turn spaces back into '+', as TestPostData does. The other base64 characters
                // pass through unchanged.
                postData += "key=" + encryptedKey.Replace("+", " ");
                postData += "&publickey=" + Convert.ToBase64String(encryptedPublicKey).Replace("+", " ");
                postData += "&userwin=" + Convert.ToBase64String(encryptedUserName).Replace("+", " ");
                postData += "&signature=" + Convert.ToBase64String(signature).Replace("+", " ");
                postData += "&types=" + Convert.ToBase64String(encryptedTypes).Replace("+", " ");
                // ASCII is enough because every value is base64 text or a plain field name.
                byte[] data = Encoding.ASCII.GetBytes(postData);

                MyLogger.InfoService("Contacting " + url + "...");

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);
                try
                {
                    // A proxy is used only when UrlProxy is non-empty, and it is always addressed
                    // over http at UrlProxy:PortProxy. A bad host or port makes the Uri
                    // constructor throw; the error is logged and rethrown to the outer catch.
                    if (GlobalSettings.UrlProxy != null && GlobalSettings.UrlProxy != "")
                    {
                        WebProxy proxy = new WebProxy(new Uri($"http://{GlobalSettings.UrlProxy}:{GlobalSettings.PortProxy}"));
                        request.Proxy = proxy;
                    }
                }
                catch (Exception e)
                {
                    MyLogger.Error("DownloadFichier impossible : " + Environment.NewLine + e.Message + Environment.NewLine + e.StackTrace);
                    throw;
                }
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                // ContentLength must equal the byte count written below, or the request stream
                // rejects the write.
                request.ContentLength = data.Length;

                MyLogger.InfoService("Sending encrypted data..");
                using (var stream = request.GetRequestStream())
                {
                    stream.Write(data, 0, data.Length);
                }

                // GetResponse throws a WebException for error statuses such as 4xx and 5xx, which
                // ends in the WebException catch. Only successful replies reach the checks that
                // follow.
                var response = (HttpWebResponse)request.GetResponse();
                string responseString; using (var reader = new StreamReader(response.GetResponseStream())) responseString = reader.ReadToEnd() ?? "";

                // An empty body means there is nothing to fetch. The method returns without
                // writing or notifying.
                if (responseString.Length == 0)
                {
                    MyLogger.InfoService("Result : EMPTY RESPONSE");
                    return;
                }
                // Any reply containing ERROR anywhere is treated as a server error. The text is
                // passed to the pairing check, which only reacts to PUBLICKEY_UNKNOWN after the
                // first colon.
                if (responseString.Contains("ERROR"))
                {
                    MyLogger.InfoService("Result : ERROR" + responseString);
                    ErrorLanteNo(responseString);
                    return;
                }

                // The reply is turned into a ResponseHttpFichiersRetourSync. Its Data is base64;
                // the SHA-256 hash of the decoded bytes is checked against SignatureSeo before
                // anything is decrypted.
                ResponseHttpFichiersRetourSync responseHttpFichiersRetourSync = (ResponseHttpFichiersRetourSync)ZipManager.DeserializeToObject(responseString);

                // A failed check drops the whole reply: no file is written and no balloon is
                // shown.
                if (!RsaSuiteEntrepriseCertificateManager.Verify(RsaSuiteEntrepriseCertificateManager.GetHash256(Convert.FromBase64String(responseHttpFichiersRetourSync.Data)), responseHttpFichiersRetourSync.SignatureSeo))
                {
                    MyLogger.InfoService("Result : INVALID SIGNATURE");
                    return;
                }

                // Data is decrypted with this call's AES key and turned into the list of files.
                // Each FichierRetourSync holds a name, a type and compressed base64 content.
                List<FichierRetourSync> fichierRetourSyncs = (List<FichierRetourSync>)ZipManager.DeserializeToObject(
                    AesManager.DecryptStringFromBytes_AesManaged(responseHttpFichiersRetourSync.Data, key));

                MyLogger.InfoService("Result : receiving " + fichierRetourSyncs.Count + " files");
                try
                {
                    // A balloon appears only when notifications are enabled and at least one file
                    // arrived. Balloon errors are swallowed so they cannot stop the files from
                    // being written.
                    if (!GlobalSettings.disableDesktopNotification && fichierRetourSyncs.Count > 0)
                        ShowDesktopNotification(
                            (fichierRetourSyncs.Count <= 1 ? "Un fichier a été récupéré" : fichierRetourSyncs.Count + " fichier ont été récupérés") + " avec succès",
                            "LanteNo", ToolTipIcon.Info);
                }
                catch
                {
                }

                // Debug listing only. Null or empty fields are shown as empty, and the date is
                // formatted as day/month/year with seconds.
                if (fichierRetourSyncs != null && fichierRetourSyncs.Count > 0)
                {
                    MyLogger.DebugService("==================================================");
                    MyLogger.DebugService(string.Format("{0} fichiers retournés par portal.example :", fichierRetourSyncs.Count));

                    foreach (var fichierRetourSync in fichierRetourSyncs)
                    {
                        string nom = string.Empty;
                        string type = string.Empty;
                        string codeBanque = string.Empty;

                        if (!string.IsNullOrEmpty(fichierRetourSync.Nom))
                        {
                            nom = fichierRetourSync.Nom;
                        }

                        if (!string.IsNullOrEmpty(fichierRetourSync.Type))
                        {
                            type = fichierRetourSync.Type;
                        }

                        if (!string.IsNullOrEmpty(fichierRetourSync.CodeBanque))
                        {
                            codeBanque = fichierRetourSync.CodeBanque;
                        }

                        MyLogger.DebugService(" - [Nom:" + nom + "]" +
                            " [Type:" + type + "]" +
                            " [DateCreation:" + fichierRetourSync.DateCreation.ToString("dd/MM/yyyy HH:mm:ss") +
                            " [CodeBanque:" + codeBanque + "]" +
                            " ...");
                    }
                    MyLogger.DebugService("==================================================");
                }

                // This list is filled only when LancerScriptPostTeletran is on. The post script
                // therefore receives only files that were really written, under their final names.
                List<string> lstFilesCopiedIntoFolderInDest = new List<string>();

                #region INTEGRATION FICHIERS RECUS
                foreach (var fichier in fichierRetourSyncs)
                {
                    MyLogger.DebugService("Traitement fichier " + (string.IsNullOrEmpty(fichier.Nom) ? "" : fichier.Nom) + " [Type:" + fichier.Type + "] ...");
                    // One file can land in several folders. With one folder of TypeFichierShort X
                    // and another of "TOUS", a file of Type X is written to both, each with its
                    // own clash renaming. The match is exact and case-sensitive.
                    var folderInfoRetours = infos.Where(x => x.TypeFichierShort.Equals(fichier.Type) || x.TypeFichierShort.Equals("TOUS")).ToList();
                    // Files with no matching folder are only logged. The loop below then has
                    // nothing to do for them.
                    if (folderInfoRetours == null || folderInfoRetours.Count == 0)
                    {
                        MyLogger.DebugService("Fichier non traité (type " + fichier.Type + " non inclus)");
                    }

                    foreach (var folderInfoRetour in folderInfoRetours)
                    {
                        // Nom comes from the server, so the combined path is checked before use. A
                        // name like ..\x.txt resolves outside FolderPath, and a rooted name makes
                        // Path.Combine return that name alone. The check below rejects both, and
                        // they are skipped with a warning.
                        string cheminCompletFichierSource = Path.Combine(folderInfoRetour.FolderPath, fichier.Nom);
                        if (!IsPathInsideFolder(folderInfoRetour.FolderPath, cheminCompletFichierSource))
                        {
                            MyLogger.WarningService("Fichier non traité (nom " + fichier.Nom + " hors du dossier " + folderInfoRetour.FolderPath + ")");
                            continue;
                        }
                        // Contenu is base64 of compressed bytes. SaveFileAs decompresses it before
                        // writing.
                        var compressedContents = Convert.FromBase64String(fichier.Contenu);

                        MyLogger.InfoService("Copie fichier " + cheminCompletFichierSource + " ...");
                        // SaveFileAs may rename the target. The ref argument brings back the name
                        // actually written, and that name is what the post script receives.
                        if (SaveFileAs(ref cheminCompletFichierSource, compressedContents) && GlobalSettings.LancerScriptPostTeletran)
                        {
                            lstFilesCopiedIntoFolderInDest.Add(cheminCompletFichierSource);
                        }
                    }
                }
                #endregion INTEGRATION FICHIERS RECUS

                #region LANCEMENT SCRIPT POST TELETRAN
                // The post script runs once per download call, with every file written in it, and
                // only if at least one was written.
                if (GlobalSettings.LancerScriptPostTeletran && lstFilesCopiedIntoFolderInDest.Count > 0)
                {
                    MyLogger.InfoService("Lancement ScriptPostTeletran.exe...");
                    var error = "";
                    // LanceScriptPostTeletran takes the whole list at once and reports failure
                    // text through the ref string. The outcome is only logged.
                    if (GlobalSettings.LanceScriptPostTeletran(lstFilesCopiedIntoFolderInDest, ref error))
                    {
                        MyLogger.InfoService("OK !");
                    }
                    else
                    {
                        MyLogger.InfoService("ERROR");
                        MyLogger.InfoService(error);
                    }
                }
                #endregion LANCEMENT SCRIPT POST TELETRAN
            }
            catch (WebException wex)
            {
                // WebException is caught separately but handled like any other error: logged and
                // never rethrown.
                MyLogger.InfoService("Generic error occurred.");
                MyLogger.ErrorService(wex);
            }
            catch (Exception ex)
            {
                MyLogger.InfoService("Generic error occurred.");
                MyLogger.ErrorService(ex);
            }
        }

        /// <summary>
        /// Decompresses first, so corrupt input fails before any file is created. On a clash it
        /// appends (n) to the name left by the previous round. For example, a.txt becomes a(1).txt
        /// and then a(1)(2).txt, because each round works on the already renamed path. Returns
        /// false after logging any error; on success cheminComplet holds the written path.
        /// </summary>
        private static bool SaveFileAs(ref string cheminComplet, byte[] input)
        {
            try
            {
                using (MemoryStream decompressed = ZipManager.Decompress(input))
                {
                    int numero = 0;
                    while (File.Exists(cheminComplet))
                    {
                        MyLogger.InfoService(cheminComplet + " existe déjà, renommage");
                        numero++;
                        string extension = Path.GetExtension(cheminComplet);
                        cheminComplet = Path.Combine(Path.GetDirectoryName(cheminComplet), Path.GetFileNameWithoutExtension(cheminComplet) + string.Format("({0})", numero) + extension);
                        MyLogger.InfoService("renommé = " + cheminComplet);
                    }

                    File.WriteAllBytes(cheminComplet, decompressed.ToArray());
                    MyLogger.InfoService("File created : " + cheminComplet);
                }
                return true;
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService("SaveFileAs > Erreur lors de la copie du fichier " + cheminComplet + " > " + ex.Message + " " + ex.StackTrace);
                MyLogger.ErrorService(ex);
                return false;
            }
        }

        /// <summary>
        /// Both paths are made absolute, and the folder gets exactly one trailing separator. So
        /// C:\Out does not accept C:\Output\f.txt, because "C:\Output\f.txt" does not start with
        /// "C:\Out\". The folder itself is not accepted either. Case is ignored, as on Windows
        /// paths, and an empty folder stands for the current directory.
        /// </summary>
        private static bool IsPathInsideFolder(string folder, string path)
        {
            string baseFull = Path.GetFullPath(string.IsNullOrEmpty(folder) ? "." : folder)
                .TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            string full = Path.GetFullPath(path);
            return full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase);
        }

        private static void ErrorLanteNo(string responseString)
        {
            // Only the text between the first and second colon is examined.
            // "ERROR:PUBLICKEY_UNKNOWN" shows the pairing warning. A reply with no colon, or with
            // the code in a later segment, shows nothing.
            string[] parts = responseString.Split(':');
            if (parts.Length > 1 && parts[1].Contains("PUBLICKEY_UNKNOWN"))
            {
                ShowDesktopNotification("Aucun appairage trouvé", "Synchro LanteNo impossible", ToolTipIcon.Warning);
            }
        }

        private static string GetTemporaryDirectory()
        {
            // A random folder name under the process temp path, created at once. Each upload batch
            // gets its own folder, so clash renaming only concerns files of that batch.
            string tempDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(tempDirectory);
            return tempDirectory;
        }

        private static void DeleteDirectory(string tempDirectory)
        {
            try
            {
                // Up to five tries one second apart, so a folder still locked just after zipping
                // gets about five seconds to free up. After the fifth failure it gives up with
                // only warnings logged. A missing folder counts as success and exits at once.
                var nbEssaiMax = 5; // attente max 5s si impossible de supprimer le dossier après 5s
                int i = 0;
                while (i < nbEssaiMax)
                {
                    i++;
                    try
                    {
                        if (Directory.Exists(tempDirectory))
                        {
                            Directory.Delete(tempDirectory, true);
                        }
                        break;
                    }
                    catch (Exception ex2)
                    {
                        MyLogger.WarningService($"DeleteDirectory (Essai {i}/{nbEssaiMax}) {tempDirectory} > Erreur > {ex2.Message} {ex2.StackTrace}");
                        Thread.Sleep(1000);
                    }
                }
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService("DeleteDirectory " + tempDirectory + " > Erreur > " + ex.Message + " " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Uses the same five tries one second apart. File.Copy without overwrite fails while the
        /// destination exists, so a taken name fails all five tries. The result comes back only
        /// through isCopieOk, which is reset to false first; no exception reaches the caller.
        /// </summary>
        private static void CopierFichier(string CheminCompletFichier_Source, string CheminCompletFichier_Dest, ref bool isCopieOk)
        {
            try
            {
                isCopieOk = false;
                var nbEssaiMax = 5; // attente max 5s si impossible de copier le fichier après 5s
                int i = 0;
                while (i < nbEssaiMax)
                {
                    i++;
                    try
                    {
                        File.Copy(CheminCompletFichier_Source, CheminCompletFichier_Dest);
                        isCopieOk = true;
                        break;
                    }
                    catch (Exception ex2)
                    {
                        MyLogger.WarningService($"CopierFichier (Essai {i}/{nbEssaiMax}) {CheminCompletFichier_Source} vers {CheminCompletFichier_Dest} > Erreur > " + ex2.Message + " " + ex2.StackTrace);
                        Thread.Sleep(1000);
                    }
                }
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService("CopierFichier " + CheminCompletFichier_Source + " vers " + CheminCompletFichier_Dest + " > Erreur > " + ex.Message + " " + ex.StackTrace);
            }
        }

        #region UploadFichiers

        /// <summary>
        /// Sends every file found in the given folders in a single zip, with no size limit, then
        /// applies actionAfterUpload to each source according to the reply. Sources are copied into
        /// a fresh temp folder first, and dicoFichiersZippesFichiersSource maps each copy back to
        /// its source. The temp folder and the zip are removed in finally, and every error is
        /// logged, not thrown. p is a log prefix such as "[2/3] ".
        /// </summary>
        public static void UploadFichiers(string userAppData, List<InfoFolder> infos, string actionAfterUpload, string url = "", string p = "")
        {
            // Création d'un dossier temporaire unique pour tous les fichiers à sync pour ce dossier
            string tempDirectory = GetTemporaryDirectory();
            //Create a zip where we'll temporary hold all the files we want to transfert
            //We'll delete these files as soon as the transfert has been completed.
            string tempZipFilename = Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) + ".zip";
            // The zip gets a random name, for example abcd1234.zip, placed in baseDir. The finally
            // block deletes it even on the early returns.
            tempZipFilename = Path.Combine(baseDir, tempZipFilename);

            try
            {
                // The endpoint comes from a text replace on the download URL. A URL containing
                // GetFichiers gets UploadFichiers in its place; a URL without that text is posted
                // to unchanged.
                url = url.Replace("GetFichiers", "UploadFichiers");
                MyLogger.InfoService(p + "Uploading files...");

                // The early return still goes through finally, which removes the temp folder
                // created above.
                if (infos.Count == 0)
                {
                    MyLogger.InfoService(p + "No folder to analyse.");
                    return;
                }

                List<string> filesToZip = new List<string>();
                Dictionary<string, string> dicoFichiersZippesFichiersSource = new Dictionary<string, string>();
                var lstFilesCopiedIntoTempFolderInSource = new List<string>();

                //Copie des fichiers à traiter dans le dossier temporaire
                #region COPIE FICHIERS A ENVOYER

                foreach (InfoFolder folder in infos)
                {
                    MyLogger.InfoService(
                        p +
                        $"Parcours [Name:{folder.Name}] " +
                        $"[Path:{folder.Path}] " +
                        $"[Pattern:{folder.Pattern}] " +
                        $"[Files Found:{folder.NbFiles}]"
                    );

                    // The file list for each folder comes from
                    // GlobalSettings.GetFilesFromDirectory. Every file returned is copied and sent
                    // in this one request.
                    var listFilesInFolder = GlobalSettings.GetFilesFromDirectory(folder);

                    MyLogger.DebugService(string.Format("{0}{1} files found in {2}...", p, listFilesInFolder.Count, folder.Path));

                    foreach (var fileToCopy in listFilesInFolder)
                    {
                        MyLogger.DebugService(p + "Traitement " + fileToCopy);

                        try
                        {
                            bool isCopieOk = false;
                            var chemin = fileToCopy;
                            // Sources from different folders can share a name, and they are
                            // flattened into one temp folder. RenameFile settles a clash:
                            // report.pdf becomes report (2).pdf, and report (2).pdf becomes report
                            // (3).pdf.
                            var pathTempTruc = Path.Combine(tempDirectory, Path.GetFileName(fileToCopy));
                            // Renaming stops after 1000 rounds. The copy then targets a taken
                            // name, fails, and that file is left out of the zip.
                            var nbMax = 1000;
                            var i = 0;
                            while (File.Exists(pathTempTruc))
                            {
                                i++;
                                MyLogger.DebugService(p + "Fichier '" + pathTempTruc + "' déjà présent dans le dossier temporaire '" + tempDirectory + "', renommage ...");
                                RenameFile(ref pathTempTruc);
                                MyLogger.DebugService(p + "Fichier renommé : '" + pathTempTruc + "'");
                                if (!File.Exists(pathTempTruc))
                                {
                                    break; // c'est OK le nouveau nom ne correspond pas à un fichier déjà existant
                                }

                                if (i == nbMax) // évite de boucler indéfiniment
                                    break;
                            }

                            MyLogger.DebugService(p + "Copie de " + chemin + " vers " + pathTempTruc + " ...");
                            CopierFichier(chemin, pathTempTruc, ref isCopieOk);
                            // The mapping is recorded whether or not the copy worked. Only copies
                            // that succeeded go into lstFilesCopiedIntoTempFolderInSource and so
                            // into the zip.
                            dicoFichiersZippesFichiersSource.Add(pathTempTruc, chemin);
                            if (isCopieOk)
                            {
                                MyLogger.DebugService(p + "Copie OK");
                                lstFilesCopiedIntoTempFolderInSource.Add(pathTempTruc);
                            }
                            else
                            {
                                MyLogger.WarningService("Copie KO");
                            }
                        }
                        catch (Exception ex)
                        {
                            MyLogger.Error(p + "Traitement fichier " + fileToCopy + " > Erreur > " + ex.Message + " " + ex.StackTrace);
                        }
                    }
                }

                // filesToZip holds temp copies, not sources. The after-upload step maps them back
                // through the dictionary.
                filesToZip.AddRange(lstFilesCopiedIntoTempFolderInSource);
                #endregion

                #region ZIP FICHIERS A ENVOYER

                //Send all those files to the server
                if (filesToZip.Count == 0)
                {
                    MyLogger.InfoService(p + "No file to upload.");
                    return;
                }

                //We'd like to transfert all the files directly but the only way to transfert a group of files
                //is to zip everything...
                using (ZipFile zip = new ZipFile())
                {
                    zip.Comment = "This zip archive was created by LanteNo for transferring files towards portal.example";

                    foreach (var fileToZip in filesToZip)
                    {
                        // Each entry sits at the zip root under its temp file name, so renamed
                        // copies such as report (2).pdf keep distinct names. The entry comment
                        // keeps the full temp path.
                        ZipEntry entry = zip.AddFile(fileToZip, "");
                        entry.FileName = Path.GetFileName(fileToZip);
                        entry.Comment = fileToZip;
                        MyLogger.InfoService(p + "Zipping: " + fileToZip + "...");
                    }

                    MyLogger.InfoService(p + "Creating zip: " + tempZipFilename);
                    zip.Save(tempZipFilename);
                    MyLogger.InfoService(p + "Zip created!");
                }

                #endregion ZIP FICHIERS A ENVOYER

                #region ENVOI FICHIERS

                // Encrypt the zip file..
                MyLogger.InfoService(p + "Generation AES key..");
                // A new AES key for this upload, separate from the one used by the download.
                var key = AesManager.GenerateKey();
                MyLogger.InfoService(p + "Encrypting AES key..");

                #region CHIFFREMENT CLE AES POUR ENVOI

                string encryptedKey = RsaSuiteEntrepriseCertificateManager.Encrypt(key);
                #endregion CHIFFREMENT CLE AES POUR ENVOI

                string publicKeyB64 = RsaClientCertificateManager.ExportPublicKeyBase64();
                if (string.IsNullOrEmpty(publicKeyB64))
                    throw new Exception(p + "Clé publique RSA absente : impossible de continuer l'upload des fichiers en mode service");

                MyLogger.InfoService(p + "Encrypting data with AES..");

                #region DETERMINATION DATA à ENVOYER CHIFFREES

                var encryptedPublicKey = AesManager.EncryptStringToBytes_AesManaged(publicKeyB64, key);
                // The zip bytes are base64-encoded, that text is AES-encrypted, and the ciphertext
                // is base64-encoded again for the form. The whole zip is therefore held in memory
                // several times while the body is built.
                var encryptedZipFileBase64 = AesManager.EncryptStringToBytes_AesManaged(Convert.ToBase64String(File.ReadAllBytes(tempZipFilename)), key);
                var encryptedUserName = AesManager.EncryptStringToBytes_AesManaged(userAppData, key);
                byte[] signature = RsaClientCertificateManager.GetSignature("some data to sign");

                // Create the data to be sent
                string encryptedKeyStr = encryptedKey.Replace("+", " ");
                string encryptedPublicKeyStr = Convert.ToBase64String(encryptedPublicKey).Replace("+", " ");
                string signatureStr = Convert.ToBase64String(signature).Replace("+", " ");
                string encryptedZipFileBase64Str = Convert.ToBase64String(encryptedZipFileBase64).Replace("+", " ");
                string encryptedUserNameStr = Convert.ToBase64String(encryptedUserName).Replace("+", " ");

                string postData = "";
                // Same fields as the download post plus zipfile, minus types. Each value already
                // has '+' replaced by a space, for the reason given in DownloadFichiers.
                postData += "key=" + encryptedKeyStr;
                postData += "&publickey=" + encryptedPublicKeyStr;
                postData += "&signature=" + signatureStr;
                postData += "&userwin=" + encryptedUserNameStr;
                postData += "&zipfile=" + encryptedZipFileBase64Str;


                byte[] data = Encoding.ASCII.GetBytes(postData);

                #endregion DETERMINATION DATA à ENVOYER CHIFFREES

                #region ENVOI DATA AU VRAI SERVEUR

                MyLogger.InfoService(p + "Contacting " + url + "...");

                // The same global TLS setting and proxy handling as the download. A proxy error is
                // logged here, rethrown, and then logged again by the outer catch.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);

                try
                {
                    if (GlobalSettings.UrlProxy != null && GlobalSettings.UrlProxy != "")
                    {
                        WebProxy proxy = new WebProxy(new Uri($"http://{GlobalSettings.UrlProxy}:{GlobalSettings.PortProxy}"));
                        request.Proxy = proxy;
                    }
                }
                catch (Exception e)
                {
                    MyLogger.Error("UploadFichier impossible : " + Environment.NewLine + e.Message + Environment.NewLine + e.StackTrace);
                    throw;
                }

                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                request.ContentLength = data.Length;

                MyLogger.InfoService(p + "Sending encrypted data..");
                using (var stream = request.GetRequestStream())
                {
                    stream.Write(data, 0, data.Length);
                }


                #endregion ENVOI DATA AU VRAI SERVEUR

                #region READ RESPONSEHTTP
                // Error statuses throw here and end in the outer catch. The sources stay in place
                // because the after-upload step is never reached.
                var response = (HttpWebResponse)request.GetResponse();
                string responseString; using (var reader = new StreamReader(response.GetResponseStream())) responseString = reader.ReadToEnd() ?? "";
                // The full reply is logged, so the DONE, FAILED and FILES_FAILED segments show up
                // in the service log.
                MyLogger.InfoService(p + "HTTP RESPONSE after uploading files " + response.StatusCode + ": (length " + responseString.Length + ") " + responseString);

                if (responseString.Length == 0)
                {
                    MyLogger.InfoService(p + "Result : EMPTY RESPONSE");
                    return;
                }

                // An ERROR reply leaves every source untouched. Only the pairing warning may be
                // shown.
                if (responseString.Contains("ERROR"))
                {
                    MyLogger.InfoService(p + "Result : ERROR" + responseString);
                    ErrorLanteNo(responseString);
                    return;
                }
                #endregion

                #endregion

                // Holds upper-cased names from the server, so matching against local file names
                // below ignores case.
                List<string> lstFilesInErreur = new List<string>();

                #region RESULTATS ENVOI FICHIERS
                // Only 202 Accepted leads to per-file actions. Any other success status, such as
                // 200, leaves every source file where it is.
                if (response.StatusCode == HttpStatusCode.Accepted)
                {
                    var nbFichiers = 0;
                    // The reply is a '|'-separated list of segments, for example
                    // DONE:3|FAILED:1|FILES_FAILED:<base64>. Unknown segments are ignored.
                    foreach (string ret in responseString.Split('|'))
                    {
                        if (ret.StartsWith("DONE:"))
                        {
                            // Split(':')[1] reads the number after the first colon. Text that is
                            // not a number is ignored, and DONE:0 shows the warning balloon
                            // instead of the success one.
                            if (int.TryParse(ret.Split(':')[1], out nbFichiers))
                            {
                                if (nbFichiers > 0)
                                {
                                    MyLogger.InfoService(p + "Fichiers synchronisés : " + nbFichiers);
                                    ShowDesktopNotification((nbFichiers > 1 ? nbFichiers + " fichiers synchronisés" : "Un fichier synchronisé") + " avec succès", "LanteNo", ToolTipIcon.Info);
                                }
                                else
                                {
                                    MyLogger.InfoService(p + "Aucun fichier n'a pu être synchronisé");
                                    ShowDesktopNotification("Aucun fichier n'a pu être synchronisé", "LanteNo", ToolTipIcon.Warning);
                                }
                            }
                        }
                        else if (ret.StartsWith("FAILED:"))
                        {
                            int nbFichiersFail = 0;
                            if (int.TryParse(ret.Split(':')[1], out nbFichiersFail) && nbFichiersFail > 0)
                            {
                                MyLogger.InfoService(p + "Fichiers en erreur : " + nbFichiersFail);
                                ShowDesktopNotification((nbFichiersFail > 1 ? nbFichiersFail + " fichiers en erreur" : "Un fichier en erreur"), "LanteNo", ToolTipIcon.Info);
                            }
                        }
                        else if (ret.StartsWith("FILES_FAILED:"))
                        {
                            // Failed names arrive as base64 of UTF-8 text separated by ';'. They
                            // are upper-cased so the comparison below ignores case.
                            string base64Filenames = ret.Replace("FILES_FAILED:", "");
                            var noms = Encoding.UTF8.GetString(Convert.FromBase64String(base64Filenames));
                            foreach (var nom in noms.Split(';'))
                            {
                                MyLogger.InfoService(p + "Ajout du fichier " + nom.ToUpper() + " à la liste des fichiers à renommer en .ERR");
                                lstFilesInErreur.Add(nom.ToUpper());
                            }
                        }
                    }

                    if (lstFilesInErreur != null && lstFilesInErreur.Count > 0)
                    {
                        MyLogger.InfoService(p + "Fichier à renommer en .ERR : " + string.Join(", ", lstFilesInErreur.ToArray()));
                    }

                    #region Déplacement fichiers dans FolderAfterUpload ou Effacer le fichier
                    // Actions apply to sources, not temp copies. Each temp path is mapped back
                    // through the dictionary, and a path missing from it is used as is.
                    foreach (var fileToZip in filesToZip)
                    {
                        var fichierSource = fileToZip;
                        if (dicoFichiersZippesFichiersSource.ContainsKey(fileToZip))
                        {
                            fichierSource = dicoFichiersZippesFichiersSource[fileToZip];
                        }

                        // A source already gone by now is skipped without any log line.
                        if (File.Exists(fichierSource))
                        {
                            try
                            {
                                // Only the file name is compared. Two sources in different folders
                                // with the same name are both treated as failed when that name is
                                // listed.
                                var fileName = Path.GetFileName(fichierSource).ToUpper();
                                string dest;

                                if (lstFilesInErreur.Contains(fileName)) // FILE in ERROR
                                {
                                    // A failed file is renamed in place with a timestamp and .ERR:
                                    // a.csv becomes a.csv.yyyy-MM-dd-HH-mm-ss.ERR. A file already
                                    // at that name is deleted first, because File.Move does not
                                    // overwrite. The continue then skips the normal action.
                                    dest = fichierSource + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".ERR";

                                    MyLogger.InfoService(p + "Fichier " + fichierSource + " dans la liste des fichiers remontés en erreur: renommage en .ERR ...");
                                    if (File.Exists(dest))
                                    {
                                        MyLogger.InfoService(p + "File " + dest + " already existed. Deleting...");
                                        File.Delete(dest);
                                        MyLogger.InfoService(p + "Old " + dest + " deleted");
                                    }

                                    File.Move(fichierSource, dest);
                                    MyLogger.InfoService(p + "File " + fichierSource + " renommé en " + dest);

                                    continue;
                                }

                                dest = "";
                                MyLogger.InfoService(p + "File " + fichierSource + " action after upload: " + actionAfterUpload + "...");
                                // The action is matched ignoring case. Any value other than
                                // DELETE, BAK, DATEBAK or MOVE leaves the source where it is.
                                switch (actionAfterUpload.ToUpper())
                                {
                                    case "DELETE":
                                        File.Delete(fichierSource);
                                        MyLogger.InfoService(p + "File " + fichierSource + " deleted");
                                        break;
                                    // BAK and DATEBAK behave the same: the file is renamed in
                                    // place to a.csv.yyyy-MM-dd-HH-mm-ss.bak, and an older file
                                    // with that name is deleted first.
                                    case "BAK":
                                    case "DATEBAK":
                                        dest = fichierSource + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".bak";
                                        if (File.Exists(dest))
                                        {
                                            MyLogger.InfoService(p + "File " + dest + " already existed. Deleting...");
                                            File.Delete(dest);
                                            MyLogger.InfoService(p + "Old " + dest + " deleted");
                                        }
                                        File.Move(fichierSource, dest);
                                        MyLogger.InfoService(p + "File " + dest + " renamed");
                                        break;
                                    case "MOVE":
                                        // MOVE keeps the timestamp and .bak suffix. a.csv lands in
                                        // GlobalSettings.folderAfterUpload as
                                        // a.csv.yyyy-MM-dd-HH-mm-ss.bak. This method does not
                                        // create that folder, so it must already exist.
                                        var nomFichierBak = fichierSource + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".bak";
                                        dest = Path.Combine(GlobalSettings.folderAfterUpload, Path.GetFileName(nomFichierBak));
                                        if (File.Exists(dest))
                                        {
                                            MyLogger.InfoService(p + "File " + dest + " already existed. Deleting...");
                                            File.Delete(dest);
                                            MyLogger.InfoService(p + "Old " + dest + " deleted");
                                        }

                                        File.Move(fichierSource, dest);
                                        MyLogger.InfoService(p + "File " + dest + " moved after upload");
                                        File.Delete(fichierSource);
                                        MyLogger.InfoService(p + "File " + fichierSource + " deleted after upload");
                                        break;
                                    default:
                                        break;
                                }
                            }
                            catch (Exception wtf)
                            {
                                // An error on one file is logged, and the loop goes on with the
                                // next source.
                                MyLogger.ErrorService(p + "Error during " + actionAfterUpload + ": " + fileToZip + " " + wtf.Message + " " + wtf.StackTrace);
                            }
                        }
                    }

                    #endregion Déplacement fichiers dans FolderAfterUpload ou Effacer le fichier
                }
                #endregion
            }
            catch (Exception e)
            {
                // Any error before or after the transfer ends the upload here. The finally block
                // still removes the temp resources.
                MyLogger.ErrorService(p + "UploadFichiers > " + e.Message + " " + e.StackTrace);
                return;
            }
            finally
            {
                // Runs on every exit, the early returns included. This keeps the temp copies and
                // the zip from piling up in the temp folder and baseDir between runs.
                if (Directory.Exists(tempDirectory))
                {
                    MyLogger.InfoService(p + "Deleting temp folder: " + tempDirectory);
                    DeleteDirectory(tempDirectory);
                    MyLogger.InfoService(p + "Done!");
                }

                if (File.Exists(tempZipFilename))
                {
                    MyLogger.InfoService(p + "Deleting zip: " + tempZipFilename);
                    File.Delete(tempZipFilename);
                    MyLogger.InfoService(p + "Done!");
                }
            }
        }

        #endregion UploadFichiers

        #region UploadFactureFournisseur

        /// <summary>
        /// Sends supplier invoices in batches of at most 10485760 bytes (10 MiB), one zip and one
        /// request per batch, and adds up the counts for one final balloon.
        /// dicoFichiersZippesFichiersSource lives across batches: the chunk builder skips any
        /// source already in it, and that is how later rounds move on to new files. The loop ends
        /// when a round finds no new file or the server reports zero successes and zero failures.
        /// </summary>
        public static void UploadFactureFournisseur(string userAppData, List<InfoFolder> infos, string actionAfterUpload, string url = "", string p = "")
        {
            // Declared outside the loop so the finally block can clean the temp folder and zip of
            // the batch that was running when an error hit.
            string tempDirectory = String.Empty;
            string tmpZipFilename = String.Empty;

            try
            {
                // The invoice endpoint comes from the same text replace as UploadFichiers, with
                // GetFichiers becoming UploadFactureFournisseur.
                url = url.Replace("GetFichiers", "UploadFactureFournisseur");
                MyLogger.InfoService(p + "Uploading files...");

                if (infos.Count == 0)
                {
                    MyLogger.InfoService(p + "No folder to analyse.");
                    return;
                }

                #region BOUCLE SUR LES FICHIERS à TRAITER PAR 10Mo Max (limitation erreur 413 Request Entity Too Large)

                int nbFilesSucessTotal = 0;
                int nbFilesFailedTotal = 0;
                UploadResult uploadResult;
                Dictionary<string, string> dicoFichiersZippesFichiersSource = new Dictionary<string, string>();

                // Each round creates its own temp folder and zip name, so no copy or archive from
                // an earlier batch is reused.
                do
                {
                    List<string> filesToZip = new List<string>();
                    List<string> lstFilesCopiedIntoTempFolder = new List<string>();

                    // Création d'un dossier temporaire unique pour tous les fichiers à sync pour ce dossier
                    tempDirectory = GetTemporaryDirectory();
                    //Create a zip where we'll temporary hold all the files we want to transfert
                    //We'll delete these files as soon as the transfert has been completed.
                    tmpZipFilename = Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) + ".zip";
                    // A random zip name in baseDir, for example abcd1234.zip. It is deleted at the
                    // end of the round.
                    tmpZipFilename = Path.Combine(baseDir, tmpZipFilename);

                    //Copie des fichiers à traiter dans le dossier temporaire
                    #region CHUNK FICHIERS A ENVOYER

                    lstFilesCopiedIntoTempFolder = GetChunkFacturesToUpload(infos, tempDirectory, dicoFichiersZippesFichiersSource, p);

                    #endregion CHUNK FICHIERS A ENVOYER

                    // No new file under the limit means every eligible source has been handled.
                    // Leaving here skips the loop test, and the final balloon still runs.
                    if (lstFilesCopiedIntoTempFolder.Count == 0)
                    {
                        MyLogger.InfoService(p + "NO MORE FILES FOUND");
                        break;
                    }

                    #region ZIP FICHIERS A ENVOYER

                    // Appends the copies to filesToZip and writes the zip. filesToZip is the list
                    // the after-upload step walks for this batch.
                    FactureZipFiles(lstFilesCopiedIntoTempFolder, filesToZip, tmpZipFilename, p);

                    #endregion ZIP FICHIERS A ENVOYER

                    #region ENVOI FICHIERS

                    // Encrypt the zip file..
                    var httpResponse = FacturesTransfert(tmpZipFilename, p, userAppData, url);

                    #endregion

                    #region RESULTATS ENVOI FICHIERS

                    // Sources are moved or deleted here, before the next round scans the folders
                    // again, so handled files are not found twice.
                    uploadResult = FacturesActionAfterUpload(httpResponse, actionAfterUpload, GlobalSettings.folderAfterUploadFacFourn, p, filesToZip, dicoFichiersZippesFichiersSource);

                    // An empty or ERROR reply, or any status other than 202, returns 0 and 0. The
                    // loop then stops even if files remain, and those sources stay in place for
                    // the next run.
                    nbFilesSucessTotal += uploadResult.nbFilesSucess;
                    nbFilesFailedTotal += uploadResult.nbFilesFailed;

                    #endregion RESULTATS ENVOI FICHIERS

                    #region TODELETE RessourcesTemporaires
                    // Cleanup after each round. The finally block calls it again, which does
                    // nothing once the folder and zip are gone.
                    FacturesDeleteTempRessources(tempDirectory, tmpZipFilename, p);

                    #endregion TODELETE RessourcesTemporaires

                } while (uploadResult != null && (uploadResult.nbFilesFailed != 0 || uploadResult.nbFilesSucess != 0)); // si l'upload n'a réussi/échoué a importer aucun fichier on doit s'arrêter pour ne pas boucler à l'infini

                #endregion BOUCLE SUR LES FICHIERS à TRAITER PAR 10Mo Max

                #region DESKTOP NOTIFICATION

                // One summary balloon for the whole invoice pass, built from the summed counts.
                ShowFacturesDesktopNotification(nbFilesSucessTotal, nbFilesFailedTotal);

                #endregion DESKTOP NOTIFICATION
            }
            catch (Exception e)
            {
                MyLogger.ErrorService(p + "UploadFacture > " + e.Message + " " + e.StackTrace);
                return;
            }
            finally
            {
                // Cleans the last batch if a round threw before its own cleanup ran.
                FacturesDeleteTempRessources(tempDirectory, tmpZipFilename, p);
            }
        }

        /// <summary>
        /// Deletes a batch's temp folder, retrying through DeleteDirectory, and its zip. An empty
        /// path simply does not exist, so nothing happens for it. An error from File.Delete is
        /// logged and rethrown to the caller.
        /// </summary>
        private static void FacturesDeleteTempRessources(string tempDirectory, string tmpZipFilename, string p)
        {
            try
            {
                #region TODELETE tempDirectory 
                if (Directory.Exists(tempDirectory))
                {
                    MyLogger.InfoService(p + "Deleting temp folder: " + tempDirectory);
                    DeleteDirectory(tempDirectory);
                    MyLogger.InfoService(p + "Done!");
                }
                #endregion TODELETE tempDirectory

                if (File.Exists(tmpZipFilename))
                {
                    MyLogger.InfoService(p + "Deleting zip: " + tmpZipFilename);
                    File.Delete(tmpZipFilename);
                    MyLogger.InfoService(p + "Done!");
                }
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService(p + "Error during FacturesDeleteTempRessources > " + ex.Message + " " + ex.StackTrace);
                throw ex;
            }
        }

        /// <summary>
        /// Appends the copies to the caller's filesToZip list, which the caller reads again
        /// afterwards, and writes one flat zip to tmpZipFileName. Returns the zip path, or null
        /// when there is nothing to zip. The caller does not use the return value and never passes
        /// an empty list.
        /// </summary>
        private static string FactureZipFiles(List<string> lstFilesCopiedIntoTempFolder, List<string> filesToZip, string tmpZipFileName, string p)
        {
            try
            {
                filesToZip.AddRange(lstFilesCopiedIntoTempFolder);

                //Send all those files to the server
                if (filesToZip.Count == 0)
                {
                    MyLogger.InfoService(p + "No file to upload.");
                    return null;
                }

                //We'd like to transfert all the files directly but the only way to transfert a group of files
                //is to zip everything...
                using (ZipFile zip = new ZipFile())
                {
                    zip.Comment = "This zip archive was created by LanteNo for transferring files towards portal.example";

                    foreach (var fileToZip in filesToZip)
                    {
                        ZipEntry entry = zip.AddFile(fileToZip, "");
                        entry.FileName = Path.GetFileName(fileToZip);
                        entry.Comment = fileToZip;
                        MyLogger.InfoService(p + "Zipping: " + fileToZip + "...");
                    }

                    MyLogger.InfoService(p + "Creating zip: " + tmpZipFileName);
                    zip.Save(tmpZipFileName);
                    MyLogger.InfoService(p + "Zip created!");
                }

                return tmpZipFileName;
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService(p + "Error during FactureZipFiles > " + ex.Message + " " + ex.StackTrace);
                throw ex;
            }
        }

        /// <summary>
        /// Called once after all batches. Each balloon replaces the previous one, so with both
        /// counts positive the failure balloon is the one left showing. Zero successes gives the
        /// warning text even when failures were counted.
        /// </summary>
        private static void ShowFacturesDesktopNotification(int nbFichiersSyncronises, int nbFilesFailed)
        {
            if (nbFichiersSyncronises > 0)
            {
                // Notification Windows
                ShowDesktopNotification((nbFichiersSyncronises > 1 ? nbFichiersSyncronises + " fichiers synchronisés" : "Un fichier synchronisé") + " avec succès", "LanteNo", ToolTipIcon.Info);
            }
            else
            {
                ShowDesktopNotification("Aucun fichier n'a pu être synchronisé", "LanteNo", ToolTipIcon.Warning);
            }

            if (nbFilesFailed > 0)
            {
                ShowDesktopNotification((nbFilesFailed > 1 ? nbFilesFailed + " fichiers en erreur" : "Un fichier en erreur"), "LanteNo", ToolTipIcon.Info);
            }
        }

        /// <summary>
        /// Copy files into temp folder with limit of 10Mo
        /// </summary>
        /// <param name="infos"></param>
        /// <param name="tempDirectory"></param>
        /// <param name="dicoFichiersZippesFichiersSource"></param>
        /// <param name="p"></param>
        /// <returns></returns>
        private static List<string> GetChunkFacturesToUpload(List<InfoFolder> infos, string tempDirectory, Dictionary<string, string> dicoFichiersZippesFichiersSource, string p)
        {
            // A file that would push the batch over the limit is skipped without ending the scan,
            // so smaller files later can still fill the batch. Example with files of 4, 4, 5 and 1
            // MiB: the total goes to 4 then 8 MiB, the 5 MiB file is skipped, and 1 MiB brings it
            // to 9 MiB; the 5 MiB file goes in the next round. A single file over the limit is
            // never picked.
            var lstFilesCopiedIntoTempFolder = new List<string>();
            int totalSizeBytes = 0;
            int limit10Mo = 10485760;
            // The size budget is shared across all folders in one round. Early folders can fill
            // the batch and push later folders into the next round.
            foreach (var folder in infos)
            {
                MyLogger.InfoService($"{p}Parcours [Name:{folder.Name}] [Path:{folder.Path}] [Pattern:{folder.Pattern}] [Files Found:{folder.NbFiles}]");

                var listFilesFromPathFolder = GlobalSettings.GetFilesFromDirectory(folder);

                List<string> listFilesInFolderAccordingLimitSize = new List<string>();
                foreach (var file in listFilesFromPathFolder)
                {
                    var info = new FileInfo(file);
                    long fileSizeInBytes = info.Length;

                    // Sources seen in an earlier round are found by searching the dictionary
                    // values. This includes sources whose copy failed, because the mapping is
                    // added whatever the copy result, so they are not retried within this pass.
                    if (dicoFichiersZippesFichiersSource.ContainsValue(file))
                        continue; // déjà pris lors d'un passage précédent

                    // Size is checked before adding. A total exactly equal to 10485760 bytes is
                    // still accepted.
                    if (totalSizeBytes + fileSizeInBytes > limit10Mo)
                    {
                        continue; // 10Mo
                    }

                    listFilesInFolderAccordingLimitSize.Add(file);
                    totalSizeBytes += (int)fileSizeInBytes;
                }

                MyLogger.DebugService($"{p}{listFilesInFolderAccordingLimitSize.Count} files (total max 10Mo) found in {folder.Path}...");

                foreach (var fileToCopy in listFilesInFolderAccordingLimitSize)
                {
                    MyLogger.DebugService(p + "Traitement " + fileToCopy);

                    try
                    {
                        bool isCopieOk = false;
                        var chemin = fileToCopy;
                        // The same flattening and RenameFile clash handling as in UploadFichiers,
                        // since folders in one batch can share file names.
                        var pathTempTruc = Path.Combine(tempDirectory, Path.GetFileName(fileToCopy));
                        var nbMax = 1000;
                        var i = 0;
                        while (File.Exists(pathTempTruc))
                        {
                            i++;
                            MyLogger.DebugService(p + "Fichier '" + pathTempTruc + "' déjà présent dans le dossier temporaire '" + tempDirectory + "', renommage ...");
                            RenameFile(ref pathTempTruc);
                            MyLogger.DebugService(p + "Fichier renommé : '" + pathTempTruc + "'");
                            if (!File.Exists(pathTempTruc))
                            {
                                break; // c'est OK le nouveau nom ne correspond pas à un fichier déjà existant
                            }

                            if (i == nbMax) // évite de boucler indéfiniment
                                break;
                        }

                        MyLogger.DebugService(p + "Copie de " + chemin + " vers " + pathTempTruc + " ...");
                        CopierFichier(chemin, pathTempTruc, ref isCopieOk);
                        // The mapping is what later rounds use to skip this source, and what the
                        // after-upload step uses to find it again from the temp copy.
                        dicoFichiersZippesFichiersSource.Add(pathTempTruc, chemin);
                        if (isCopieOk)
                        {
                            MyLogger.DebugService(p + "Copie OK");
                            lstFilesCopiedIntoTempFolder.Add(pathTempTruc);
                        }
                        else
                        {
                            MyLogger.WarningService("Copie KO");
                        }
                    }
                    catch (Exception ex)
                    {
                        MyLogger.Error(p + "Traitement fichier " + fileToCopy + " > Erreur > " + ex.Message + " " + ex.StackTrace);
                    }
                }
            }

            return lstFilesCopiedIntoTempFolder;
        }

        /// <summary>
        /// Return Response HTTP of transfert file to the server
        /// </summary>
        /// <param name="tmpZipFilename"></param>
        /// <param name="p"></param>
        /// <param name="userAppData"></param>
        /// <param name="url"></param>
        /// <returns></returns>
        private static HttpWebResponse FacturesTransfert(string tmpZipFilename, string p, string userAppData, string url)
        {
            // Builds and posts the same encrypted form as UploadFichiers and returns the response
            // unread. GetResponse throws on HTTP error statuses; the error is logged here and
            // rethrown, which ends the batch loop.
            try
            {
                // Encrypt the zip file..
                MyLogger.InfoService(p + "Generation AES key..");
                var key = AesManager.GenerateKey();
                MyLogger.InfoService(p + "Encrypting AES key..");
                string encryptedKey = RsaSuiteEntrepriseCertificateManager.Encrypt(key);
                string publicKeyB64 = RsaClientCertificateManager.ExportPublicKeyBase64();
                if (string.IsNullOrEmpty(publicKeyB64))
                    throw new Exception(p + "Clé publique RSA absente : impossible de continuer l'upload des fichiers en mode service");

                MyLogger.InfoService(p + "Encrypting data with AES..");
                var encryptedPublicKey = AesManager.EncryptStringToBytes_AesManaged(publicKeyB64, key);
                // The zip is read from disk after FactureZipFiles has saved it, so this call must
                // follow the zip step of the same round.
                var encryptedZipFileBase64 = AesManager.EncryptStringToBytes_AesManaged(Convert.ToBase64String(File.ReadAllBytes(tmpZipFilename)), key);
                var encryptedUserName = AesManager.EncryptStringToBytes_AesManaged(userAppData, key);
                byte[] signature = RsaClientCertificateManager.GetSignature("some data to sign");

                // Create the data to be sent
                string encryptedKeyStr = encryptedKey.Replace("+", " ");
                string encryptedPublicKeyStr = Convert.ToBase64String(encryptedPublicKey).Replace("+", " ");
                string signatureStr = Convert.ToBase64String(signature).Replace("+", " ");
                string encryptedZipFileBase64Str = Convert.ToBase64String(encryptedZipFileBase64).Replace("+", " ");
                string encryptedUserNameStr = Convert.ToBase64String(encryptedUserName).Replace("+", " ");


                string postData = "";
                postData += "key=" + encryptedKeyStr;
                postData += "&publickey=" + encryptedPublicKeyStr;
                postData += "&signature=" + signatureStr;
                postData += "&userwin=" + encryptedUserNameStr;
                postData += "&zipfile=" + encryptedZipFileBase64Str;

                byte[] data = Encoding.ASCII.GetBytes(postData);

                MyLogger.InfoService(p + "Contacting " + url + "...");

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);
                try
                {
                    if (GlobalSettings.UrlProxy != null && GlobalSettings.UrlProxy != "")
                    {
                        WebProxy proxy = new WebProxy(new Uri($"http://{GlobalSettings.UrlProxy}:{GlobalSettings.PortProxy}"));
                        request.Proxy = proxy;
                    }
                }
                catch (Exception e)
                {
                    MyLogger.Error("UploadFacture impossible : " + Environment.NewLine + e.Message + Environment.NewLine + e.StackTrace);
                    throw;
                }

                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                request.ContentLength = data.Length;

                MyLogger.InfoService(p + "Sending encrypted data..");
                using (var stream = request.GetRequestStream())
                {
                    stream.Write(data, 0, data.Length);
                }

                // The response is handed over unread. FacturesActionAfterUpload reads its stream
                // and decides what happens to the sources.
                return (HttpWebResponse)request.GetResponse();
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService(p + "Error during FacturesTransfert: " + ex.Message + " " + ex.StackTrace);
                throw ex;
            }
        }

        /// <summary>
        /// Reads one batch reply and applies the invoice action to each source. Returns the DONE
        /// and FAILED counts, which drive the caller's loop test. An empty reply, an ERROR reply or
        /// a non-202 status returns 0 and 0 with no file touched.
        /// </summary>
        private static UploadResult FacturesActionAfterUpload(HttpWebResponse responseHttp, string actionAfterUpload, string folderAfterUpload, string p,
                                                    List<string> filesToZip, Dictionary<string, string> dicoFichiersZippesFichiersSource)
        {
            try
            {
                string responseString; using (var reader = new StreamReader(responseHttp.GetResponseStream())) responseString = reader.ReadToEnd() ?? "";

                int nbFilesSuccess = 0;
                int nbFilesFailed = 0;

                MyLogger.InfoService(p + "HTTP RESPONSE after uploading files " + responseHttp.StatusCode + ": (length " + responseString.Length + ") " + responseString);

                if (responseString.Length == 0)
                {
                    MyLogger.InfoService(p + "Result : EMPTY RESPONSE");
                    return new UploadResult() { nbFilesFailed = nbFilesFailed, nbFilesSucess = nbFilesSuccess};
                }

                if (responseString.Contains("ERROR"))
                {
                    MyLogger.InfoService(p + "Result : ERROR" + responseString);
                    ErrorLanteNo(responseString);
                    return new UploadResult() { nbFilesFailed = nbFilesFailed, nbFilesSucess = nbFilesSuccess };
                }

                List<string> lstFilesInError = new List<string>();
                if (responseHttp.StatusCode == HttpStatusCode.Accepted)
                {
                    foreach (string ret in responseString.Split('|'))
                    {
                        if (ret.StartsWith("DONE:"))
                        {
                            // The out argument overwrites the count, so when DONE appears twice
                            // the last one wins, and a failed parse sets it to 0.
                            if (int.TryParse(ret.Split(':')[1], out nbFilesSuccess))
                            {
                                if (nbFilesSuccess > 0)
                                {
                                    MyLogger.InfoService(p + "Fichiers synchronisés : " + nbFilesSuccess);
                                }
                                else
                                {
                                    MyLogger.InfoService(p + "Aucun fichier n'a pu être synchronisé");
                                }
                            }
                        }
                        else if (ret.StartsWith("FAILED:"))
                        {
                            // A FAILED count that fails to parse becomes 0. Only a positive count
                            // is logged.
                            if (int.TryParse(ret.Split(':')[1], out nbFilesFailed) && nbFilesFailed > 0)
                            {
                                MyLogger.InfoService(p + "Fichiers en erreur : " + nbFilesFailed);
                            }
                        }
                        else if (ret.StartsWith("FILES_FAILED:"))
                        {
                            string base64Filenames = ret.Replace("FILES_FAILED:", "");
                            var noms = Encoding.UTF8.GetString(Convert.FromBase64String(base64Filenames));

                            foreach (var nom in noms.Split(';'))
                            {
                                MyLogger.InfoService(p + "Ajout de la facture " + nom.ToUpper() + " à la liste des factures en erreur");
                                lstFilesInError.Add(nom.ToUpper());
                            }
                        }
                        else if (ret.StartsWith("FILES_ERR"))
                        {
                            // FILES_ERR carries a JSON object mapping file names to messages. It
                            // is only logged and does not change which files count as failed;
                            // FILES_FAILED decides that.
                            Dictionary<string, string> dico = JsonConvert.DeserializeObject<Dictionary<string, string>>(ret.Replace("FILES_ERR:", ""));
                            MyLogger.WarningService("===================== ERREURS FICHIERS =====================");
                            foreach (var item in dico)
                            {
                                MyLogger.WarningService(p + "Fichier : " + item.Key + " - " + item.Value);
                            }
                            MyLogger.WarningService("=================== FIN ERREURS FICHIERS ===================");
                        }
                    }

                    if (lstFilesInError != null && lstFilesInError.Count > 0)
                    {
                        MyLogger.InfoService($"{p} {lstFilesInError.Count} facture(s) à déplacer dans le répertoire facture en ERREUR :" + " " + string.Join(", ", lstFilesInError.ToArray()));
                    }

                    #region Déplacement fichiers dans FolderAfterUpload ou Effacer le fichier
                    foreach (var fileToZip in filesToZip)
                    {
                        var fichierSource = fileToZip;
                        if (dicoFichiersZippesFichiersSource.ContainsKey(fileToZip))
                        {
                            fichierSource = dicoFichiersZippesFichiersSource[fileToZip];
                        }

                        if (File.Exists(fichierSource))
                        {
                            try
                            {
                                var fileName = Path.GetFileName(fichierSource).ToUpper();

                                // A failed invoice goes to a "Factures en ERREUR" subfolder: of
                                // its own folder, or of folderAfterUpload when the action is MOVE.
                                // Example with MOVE: C:\In\f.pdf and folderAfterUpload C:\Done end
                                // as C:\Done\Factures en ERREUR\f.pdf. If that name is taken, it
                                // becomes f_yyyy-MM-dd_HH-mm-ss.pdf in the same place.
                                if (lstFilesInError.Contains(fileName)) // FILE in ERROR
                                {
                                    var filePathError = fichierSource;
                                    if (actionAfterUpload.ToUpper() == "MOVE")
                                    {
                                        if (!Directory.Exists(folderAfterUpload))
                                        {
                                            Directory.CreateDirectory(folderAfterUpload);
                                        }
                                        filePathError = Path.Combine(folderAfterUpload, Path.GetFileName(filePathError));
                                    }
                                    filePathError = GetPathToFactureProcessed(filePathError, false); // no date
                                    if (File.Exists(filePathError))
                                    {
                                        MyLogger.WarningService(p + "File " + filePathError + " already existed. Adding DateTime...");
                                        filePathError = AddDateTimeToFilenameWithPath(filePathError);
                                    }
                                    File.Move(fichierSource, filePathError);
                                    MyLogger.InfoService(p + "File " + filePathError + " moved after upload");
                                    File.Delete(fichierSource);
                                    MyLogger.InfoService(p + "File " + fichierSource + " deleted after upload");
                                    continue;
                                }


                                var filePathDone = "";
                                MyLogger.InfoService(p + "File " + fichierSource + " action after upload: " + actionAfterUpload + "...");
                                // Handled actions are DELETE, DIRDONE and MOVE, matched ignoring
                                // case. BAK and DATEBAK have no case here, unlike UploadFichiers,
                                // so with those values successful invoices stay in place.
                                switch (actionAfterUpload.ToUpper())
                                {
                                    case "DELETE":
                                        File.Delete(fichierSource);
                                        MyLogger.InfoService(p + "File " + fichierSource + " deleted");
                                        break;
                                    case "DIRDONE":
                                        // DIRDONE moves the file into a "Factures TRAITEES"
                                        // subfolder of its own folder, created if needed. A clash
                                        // gets a timestamp suffix.
                                        filePathDone = GetPathToFactureProcessed(fichierSource, true);
                                        if (File.Exists(filePathDone))
                                        {
                                            MyLogger.WarningService(p + "File " + filePathDone + " already existed. Adding DateTime...");
                                            filePathDone = AddDateTimeToFilenameWithPath(filePathDone);
                                        }
                                        File.Move(fichierSource, filePathDone);
                                        MyLogger.InfoService(p + "File " + filePathDone + " moved after upload");
                                        File.Delete(fichierSource);
                                        MyLogger.InfoService(p + "File " + fichierSource + " deleted after upload");

                                        break;
                                    case "MOVE":
                                        // MOVE keeps the original name, and folderAfterUpload is
                                        // created if needed. A timestamp is added only on a clash:
                                        // f.pdf becomes f_yyyy-MM-dd_HH-mm-ss.pdf.
                                        var pathToMove = System.IO.Path.Combine(folderAfterUpload, Path.GetFileName(fichierSource));
                                        if (!Directory.Exists(folderAfterUpload))
                                        {
                                            Directory.CreateDirectory(folderAfterUpload);
                                        }
                                        if (File.Exists(pathToMove))
                                        {
                                            MyLogger.WarningService(p + "File " + pathToMove + " already existed. Adding DateTime...");
                                            pathToMove = AddDateTimeToFilenameWithPath(pathToMove);
                                        }
                                        File.Move(fichierSource, pathToMove);
                                        MyLogger.InfoService(p + "File " + pathToMove + " moved after upload");
                                        File.Delete(fichierSource);
                                        MyLogger.InfoService(p + "File " + fichierSource + " deleted after upload");
                                        break;
                                    default:
                                        break;
                                }
                            }
                            catch (Exception wtf)
                            {
                                // An error on one invoice is logged, and the loop goes on with the
                                // next source.
                                MyLogger.ErrorService(p + "Error during " + actionAfterUpload + ": " + fileToZip + " " + wtf.Message + " " + wtf.StackTrace);
                            }
                        }
                    }
                    #endregion Déplacement fichiers dans FolderAfterUpload ou Effacer le fichier
                }

                // Counts come only from the DONE and FAILED segments. A 202 reply without them
                // returns 0 and 0, which stops the caller's loop.
                return new UploadResult() { nbFilesFailed = nbFilesFailed, nbFilesSucess = nbFilesSuccess };
            }
            catch (Exception ex)
            {
                MyLogger.ErrorService(p + "Error during FacturesActionAfterUpload: " + ex.Message + " " + ex.StackTrace);
                throw ex;
            }
        }

        /// <summary>
        /// isImported true picks the processed folder and false the error folder. The subfolder is
        /// created beside the file if missing, so callers can move straight into the returned path.
        /// Example: C:\In\f.pdf with true gives C:\In\Factures TRAITEES\f.pdf.
        /// </summary>
        private static string GetPathToFactureProcessed(string fullFilePath, bool isImported)
        {
            string dirName = Path.GetDirectoryName(fullFilePath);
            string fileName = Path.GetFileName(fullFilePath);

            var nameFolder = isImported
                ? "Factures TRAITEES"
                : "Factures en ERREUR";

            var newPath = Path.Combine(dirName, nameFolder);
            if (!Directory.Exists(newPath))
            {
                Directory.CreateDirectory(newPath);
            }

            return Path.Combine(dirName, nameFolder, fileName);
        }

        /// <summary>
        /// Inserts local time before the extension: C:\x\f.pdf becomes
        /// C:\x\f_yyyy-MM-dd_HH-mm-ss.pdf. The resolution is one second.
        /// </summary>
        private static string AddDateTimeToFilenameWithPath(string fullFilePath)
        {
            string dirName = Path.GetDirectoryName(fullFilePath);
            string fileName = Path.GetFileNameWithoutExtension(fullFilePath);
            var fileNameExt = Path.GetExtension(fullFilePath);

            return Path.Combine(dirName, $"{fileName}_{DateTime.Now:yyyy-MM-dd_HH-mm-ss}{fileNameExt}");
        }

        #endregion UploadFactureFournisseur

        /// <summary>
        /// Bumps a " (n)" counter before the extension: a.txt becomes a (2).txt, and a (2).txt
        /// becomes a (3).txt. The regex runs on the whole path, so its first group includes the
        /// directory; Path.Combine returns that rooted part unchanged, which keeps the result in
        /// the same folder. Stems over 200 characters are cut to 190, but only when no counter is
        /// present yet.
        /// </summary>
        public static void RenameFile(ref string filepath)
        {
            try
            {
                string dirName = Path.GetDirectoryName(filepath);
                string fileName = Path.GetFileNameWithoutExtension(filepath);
                if (fileName.Length > 200)
                {
                    fileName = fileName.Substring(0, 190);
                }
                string extension = Path.GetExtension(filepath);
                int numero = 1;
                Match match = Regex.Match(filepath, @"(.+) \((\d+)\)\.\w+");
                if (match.Success)
                {
                    fileName = match.Groups[1].Value;
                    numero = int.Parse(match.Groups[2].Value);
                }
                numero++;
                filepath = Path.Combine(dirName, string.Format("{0} ({1}){2}", fileName, numero, extension));
            }
            catch (Exception ex)
            {
                // On error the path keeps its old value. A caller's File.Exists loop then keeps
                // looping until its own round limit.
                MyLogger.ErrorService("RenameFile > Erreur [file:" + filepath + "] > " + ex.Message + " " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Shows the message in a new tray icon for 2000 ms, using the running assembly's own icon.
        /// Any icon type other than Warning is shown as Info. When the balloon closes, the handler
        /// hides and disposes that icon. Errors are only logged.
        /// </summary>
        private static void ShowDesktopNotification(string message, string title = "LanteNo", ToolTipIcon typeIcon = ToolTipIcon.Info)
        {
            try
            {
                // One notification at a time: Mono's NotifyIcon fails when a second balloon comes over the first.
                RemoveDesktopNotification();
                notificationIcon = new NotifyIcon();
                notificationIcon.Visible = true;
                notificationIcon.Icon = Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
                notificationIcon.ShowBalloonTip(2000, title, message, typeIcon == ToolTipIcon.Warning ? ToolTipIcon.Warning : ToolTipIcon.Info);
                notificationIcon.BalloonTipClosed += (sender, e) =>
                {
                    var thisIcon = (NotifyIcon)sender;
                    thisIcon.Visible = false;
                    thisIcon.Dispose();
                };
            }
            catch (Exception e)
            {
                MyLogger.Error("ShowDesktopNotification > Erreur > " + e.Message + " " + e.StackTrace);
            }
        }

        /// <summary>
        /// Hides and disposes the current icon. The field keeps pointing at it until the next
        /// ShowDesktopNotification replaces it. Errors are logged, never thrown.
        /// </summary>
        public static void RemoveDesktopNotification()
        {
            try
            {
                if (notificationIcon != null)
                {
                    notificationIcon.Visible = false;
                    notificationIcon.Icon = null;
                    notificationIcon.Dispose();
                }
            }
            catch (Exception e)
            {
                MyLogger.Error("RemoveDesktopNotification > Erreur > " + e.Message + " " + e.StackTrace);
            }
        }

        /// <summary>
        /// Counts for one invoice batch, taken from the server's DONE and FAILED segments.
        /// UploadFactureFournisseur adds them up and stops its loop when both are zero.
        /// </summary>
        public class UploadResult
        {
            public int nbFilesSucess { get; set; }
            public int nbFilesFailed { get; set; }
        }

        #region TEST

        /// <summary>
        /// Reverses the client-side encoding of an upload post. Spaces go back to '+', the key is
        /// passed to RsaSuiteEntrepriseCertificateManager.Decrypt, and each field is then
        /// AES-decrypted with the result. The decoded values stay in locals and any error is kept
        /// in a local string, so the method returns nothing and throws nothing.
        /// </summary>
        [Obsolete]
        public static void TestPostData(string key, string publickey, string signature, string zipfile)
        {
            try
            {
                // Undoes the '+' to space swap made when the post body was built.
                key = key.Replace(" ", "+");
                zipfile = zipfile.Replace(" ", "+");
                publickey = publickey.Replace(" ", "+");
                signature = signature.Replace(" ", "+");

                var error = "";
                var AesKey = RsaSuiteEntrepriseCertificateManager.Decrypt(key, ref error);
                if (!String.IsNullOrEmpty(error))
                {
                    throw new Exception(error);
                }

                string publicKeyB64 = AesManager.DecryptStringFromBytes_AesManaged(publickey, AesKey);

                // The public key field is base64 inside the AES layer, so it is decoded once more
                // here to get the key text.
                string clearPublicKeyB64 = Encoding.UTF8.GetString(Convert.FromBase64String(publicKeyB64));

                var compressedZip = Convert.FromBase64String(AesManager.DecryptStringFromBytes_AesManaged(zipfile, AesKey));

                var clearZip = Encoding.UTF8.GetString(compressedZip);
            }
            catch (Exception ex)
            {
                var erreur = ex.Message;
            }
        }

        #endregion TEST
    }
}
