/*
 * Holds the application's settings in static fields and moves them to and from a line-based config
 * file; it also lists candidate files in watched folders and launches ScriptPostTeletran.exe on
 * them. ReadConfigFile parses the file at CONFIG_FILE into the folder lists and key values, and
 * UpdateConfigFile writes the same fields back in a layout ReadConfigFile accepts.
 * ReadLanteNoIniFile can point CONFIG_FILE at a copy under BaseDir, so it has to run before
 * ReadConfigFile for that choice to apply. GetFilesFromDirectory filters a folder's files by the
 * extension lists and a wildcard pattern, and LanceScriptPostTeletran passes those paths to the
 * executable in batches.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Diagnostics;
using LanteNoDll.Models;

namespace LanteNoDll
{
    /// <summary>
    /// All members are static, so every caller in the process shares one set of values.
    /// </summary>
    public class GlobalSettings
    {
        /// <summary>
        /// Per-user folder under LocalApplicationData; CONFIG_FILE defaults to settings.config
        /// inside it until ReadLanteNoIniFile replaces it.
        /// </summary>
        public static string LOCAL_DATA = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo");
        public static string CONFIG_FILE { get; set; } = Path.Combine(LOCAL_DATA, "settings.config");
        public static string APP_NAME = "fr.jalmera.lanteno";

        /// <summary>
        /// GetFilesFromDirectory always leaves out files with these lower-case extensions;
        /// skipExtensions adds the user's own, read from SKIP_EXTENSIONS.
        /// </summary>
        public static List<string> invalidExtensions = new List<string>() { ".bak", ".err", ".exe", ".zip", ".7z", ".dll" };
        public static List<string> skipExtensions = new List<string>();
        /// <summary>
        /// Saved as NEWFILES. When reading, TryParse writes 0 into this field if the value doesn't
        /// parse.
        /// </summary>
        public static int lastNbNewFiles = 0;
        public static int lastNbNewFactures = 0;
        public static bool showServiceInstaller = true;
        public static bool disableDesktopNotification = false;

        /// <summary>
        /// Watched folders, one entry per line of the [FOLDERS] section; the two invoice lists are
        /// filled from their own sections in the same way.
        /// </summary>
        public static List<InfoFolder> folders = new List<InfoFolder>();
        public static List<InfoFolder> foldersFacFourn = new List<InfoFolder>();
        public static List<InfoFolder> foldersFacClient = new List<InfoFolder>();
        public static List<InfoFolderRetour> foldersRetour = new List<InfoFolderRetour>();

        public static DateTime? lastNotification = null;
        /// <summary>
        /// These defaults apply when the config file has no matching ACTION_AFTER_* or
        /// FOLDER_AFTER_* line. ReadConfigFile does not reset them, so a value read earlier stays
        /// when a later file omits the key.
        /// </summary>
        public static string actionAfterUpload = "BAK";
        public static string folderAfterUpload = "";
        public static string actionAfterUploadFacFourn = "DIRDONE";
        public static string actionAfterUploadFacClient = "DIRDONE";
        public static string folderAfterUploadFacFourn = "";
        public static string folderAfterUploadFacClient = "";
        public static string PathScriptApresRecuperation { get; set; }
        public static string UrlServerSeo { get; set; }
        public static string EmailUserSeo { get; set; }
        public static string DateCreationAppairage { get; set; }
        public static string DateDerniereRecuperation { get; set; }
        public static bool LancerScriptPostTeletran { get; set; }
        /// <summary>
        /// Url du proxy
        /// </summary>
        public static string UrlProxy { get; set; }
        /// <summary>
        /// Port du proxy
        /// </summary>
        public static string PortProxy { get; set; }
        public static bool isFactureEnabled = false;
        public static bool isSynchro = false;

        /// <summary>
        /// Parses CONFIG_FILE line by line. A header line opens one of four folder sections, and a
        /// blank line closes it. Inside a section each line becomes a folder entry; outside one,
        /// the line is tested against KEY= names with an upper-cased Contains, in a fixed order.
        /// Only the folder lists, isFactureEnabled, UrlServerSeo, EmailUserSeo and
        /// DateCreationAppairage are reset first; every other field keeps its previous value when
        /// its key is absent. A missing file throws from File.ReadAllLines.
        /// </summary>
        public static void ReadConfigFile()
        {
            folders = new List<InfoFolder>();
            foldersRetour = new List<InfoFolderRetour>();
            foldersFacFourn = new List<InfoFolder>();
            foldersFacClient = new List<InfoFolder>();
            string[] lines = File.ReadAllLines(CONFIG_FILE);
            bool is_folder_block = false;
            bool is_folder_retour_block = false;
            bool is_folder_factfourn_block = false;
            bool is_folder_factclient_block = false;
            isFactureEnabled = false;
            UrlServerSeo = null;
            EmailUserSeo = null;
            DateCreationAppairage = null;

            foreach (string ln in lines)
            {
                // A blank line closes every section, which is why UpdateConfigFile writes one
                // after each folder list.
                if (ln.Trim().Length == 0)
                {
                    is_folder_block = false;
                    is_folder_retour_block = false;
                    is_folder_factfourn_block = false;
                    is_folder_factclient_block = false;
                    continue;
                }
                else if (ln.ToUpper().Equals("[FOLDERS]"))
                {
                    is_folder_factfourn_block = false;
                    is_folder_factclient_block = false;
                    is_folder_retour_block = false;
                    is_folder_block = true;
                    continue;
                }
                else if (ln.ToUpper().Equals("[FOLDERS_FACTURE_FOURNISSEUR]"))
                {
                    is_folder_factfourn_block = true;
                    is_folder_factclient_block = false;
                    is_folder_retour_block = false;
                    is_folder_block = false;
                    continue;
                }
                else if (ln.ToUpper().Equals("[FOLDERS_FACTURE_CLIENT]"))
                {
                    is_folder_factclient_block = true;
                    is_folder_factfourn_block = false;
                    is_folder_retour_block = false;
                    is_folder_block = false;
                    continue;
                }
                else if (ln.ToUpper().Equals("[FOLDERS_RETOUR]"))
                {
                    is_folder_block = false;
                    is_folder_retour_block = true;
                    is_folder_factfourn_block = false;
                    is_folder_factclient_block = false;
                    continue;
                }
                else if (ln.Contains("["))
                {
                    // Any other line containing '[' closes every folder section. It does not
                    // continue, so it is still tested against the key names below.
                    is_folder_block = false;
                    is_folder_retour_block = false;
                    is_folder_factclient_block = false;
                    is_folder_factfourn_block = false;
                }

                if (is_folder_block)
                {
                    if (ln.Trim().Length > 0)
                    {
                        try
                        {
                            // If the InfoFolder constructor throws, the empty catch drops that
                            // line and parsing goes on.
                            folders.Add(new InfoFolder(ln));
                        }
                        catch { }
                    }
                }
                else if (is_folder_retour_block)
                {
                    // Only lines with exactly one ';' are kept. The fields are split again without
                    // Trim, so spaces around them stay in the stored strings.
                    if (ln.Trim().Split(';').Length == 2)
                    {
                        string[] vals = ln.Split(';');
                        foldersRetour.Add(new InfoFolderRetour(vals[0], vals[1]));
                    }
                }
                else if (is_folder_factfourn_block)
                {
                    if (ln.Trim().Length > 0)
                    {
                        try
                        {
                            foldersFacFourn.Add(new InfoFolder(ln));
                        }
                        catch { }
                    }
                }
                else if (is_folder_factclient_block)
                {
                    if (ln.Trim().Length > 0)
                    {
                        try
                        {
                            foldersFacClient.Add(new InfoFolder(ln));
                        }
                        catch { }
                    }
                }
                else if (ln.ToUpper().Contains("NEWFILES="))
                {
                    // Split('=')[1] keeps only the text up to any second '='. Keys whose values
                    // may contain '=', such as paths and URLs, use Split with a count of 2
                    // instead.
                    Int32.TryParse(ln.Split('=')[1], out lastNbNewFiles);
                }
                else if (ln.ToUpper().Contains("LAST_NOTIFICATION="))
                {
                    DateTime val;
                    // Only text in dd/MM/yyyy form is accepted, which matches what
                    // UpdateConfigFile writes; anything else leaves lastNotification as it was.
                    if (DateTime.TryParseExact(ln.Split('=')[1], "dd/MM/yyyy", null, System.Globalization.DateTimeStyles.None, out val))
                        lastNotification = val.Date;
                }
                else if (ln.ToUpper().Contains("IS_SYNCHRO="))
                {
                    // The flag is set when TRUE appears anywhere on the line in any case;
                    // otherwise it is set false.
                    isSynchro = ln.ToUpper().Contains("TRUE");
                }
                else if (ln.ToUpper().Contains("SHOW_SERVICE_INSTALLER="))
                {
                    showServiceInstaller = ln.ToUpper().Contains("TRUE");
                }
                else if (ln.ToUpper().Contains("DISABLE_NOTIFICATIONS="))
                {
                    disableDesktopNotification = ln.ToUpper().Contains("TRUE");
                }
                else if (ln.ToUpper().Contains("SCRIPT_POST_TELETRAN="))
                {
                    LancerScriptPostTeletran = ln.ToUpper().Contains("TRUE");
                }
                else if (ln.ToUpper().Contains("ACTION_AFTER_UPLOAD="))
                {
                    actionAfterUpload = ln.Split('=')[1];
                }
                else if (ln.ToUpper().Contains("ACTION_AFTER_FACFOURN_UPLOAD="))
                {
                    actionAfterUploadFacFourn = ln.Split('=')[1];
                }
                else if (ln.ToUpper().Contains("ACTION_AFTER_FACCLIENT_UPLOAD="))
                {
                    actionAfterUploadFacClient = ln.Split('=')[1];
                }
                else if (ln.ToUpper().Contains("FACTURE_ENABLED="))
                {
                    // Unlike the other flags, this one needs the whole upper-cased line to equal
                    // FACTURE_ENABLED=TRUE, so leading spaces or trailing text give false.
                    isFactureEnabled = ln.ToUpper() == "FACTURE_ENABLED=TRUE";
                }
                else if (ln.ToUpper().Contains("FOLDER_AFTER_UPLOAD="))
                {
                    folderAfterUpload = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("FOLDER_AFTER_FACFOURN_UPLOAD="))
                {
                    folderAfterUploadFacFourn = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("FOLDER_AFTER_FACCLIENT_UPLOAD="))
                {
                    folderAfterUploadFacClient = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("PROXY_URL="))
                {
                    // PROXY_URL= is tested before URL= because a proxy line also contains URL= and
                    // would otherwise be stored as the server address.
                    UrlProxy = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("PROXY_PORT="))
                {
                    PortProxy = ln.Split('=')[1];
                }
                else if (ln.ToUpper().Contains("URL="))
                {
                    UrlServerSeo = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("MAIL_USER_SEO="))
                {
                    // UpdateConfigFile writes this key as EMAIL_USER_SEO=, which this Contains
                    // test still matches.
                    EmailUserSeo = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("DATE_APPAIRAGE="))
                {
                    DateCreationAppairage = ln.Split('=')[1];
                }
                else if (ln.ToUpper().Contains("PATH_SCRIPT="))
                {
                    PathScriptApresRecuperation = ln.Split(new char[] { '=' }, 2)[1];
                }
                else if (ln.ToUpper().Contains("DATE_DERNIERE_RECUPERATION="))
                {
                    DateTime date = new DateTime();
                    // The raw text is stored only when DateTime.TryParse accepts it under the
                    // current culture; an unparsable value leaves the previous one.
                    if (DateTime.TryParse(ln.Split('=')[1], out date))
                    {
                        DateDerniereRecuperation = ln.Split('=')[1];
                    }
                }
                else if (ln.ToUpper().Contains("SKIP_EXTENSIONS="))
                {
                    // The value is lower-cased and split on '|' with empty entries dropped, so
                    // SKIP_EXTENSIONS=.TMP||.log gives .tmp and .log. Entries need their dot,
                    // because they are compared with Path.GetExtension results.
                    skipExtensions = ln.Split('=')[1].ToLower().Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                }
            }
        }

        /// <summary>
        /// Overwrites CONFIG_FILE completely. Folder sections are written only when non-empty, each
        /// followed by a blank line so ReadConfigFile closes the section, and the remaining values
        /// go under [OTHERS]. Null or empty strings are skipped, and most false flags are left out;
        /// ReadConfigFile then keeps its in-memory value for them rather than setting false.
        /// </summary>
        public static void UpdateConfigFile()
        {
            using (StreamWriter wf = new StreamWriter(CONFIG_FILE, false))
            {
                if (folders != null && folders.Count > 0)
                {
                    wf.WriteLine("[FOLDERS]");
                    foreach (var fold in folders)
                    {
                        // One line per folder, written as path;pattern.
                        wf.WriteLine(fold.Path + ";" + fold.Pattern);
                    }
                    wf.WriteLine("");
                }
                if (foldersRetour != null && foldersRetour.Count > 0)
                {
                    wf.WriteLine("[FOLDERS_RETOUR]");
                    foreach (var fold in foldersRetour)
                    {
                        wf.WriteLine(fold.FolderPath + ";" + fold.TypeFichier);
                    }
                    wf.WriteLine("");
                }
                
                if (foldersFacFourn != null && foldersFacFourn.Count > 0)
                {
                    wf.WriteLine("[FOLDERS_FACTURE_FOURNISSEUR]");
                    foreach (var fold in foldersFacFourn)
                    {
                        wf.WriteLine(fold.Path + ";" + fold.Pattern);
                    }
                    wf.WriteLine("");
                }

                if (foldersFacClient != null && foldersFacClient.Count > 0)
                {
                    wf.WriteLine("[FOLDERS_FACTURE_CLIENT]");
                    foreach (var fold in foldersFacClient)
                    {
                        wf.WriteLine(fold.Path + ";" + fold.Pattern);
                    }
                    wf.WriteLine("");
                }

                wf.WriteLine("[OTHERS]");
                wf.WriteLine("ACTION_AFTER_UPLOAD=" + actionAfterUpload);
                // Formatting a bool gives True or False; upper-casing it matches the exact
                // FACTURE_ENABLED=TRUE test on reading.
                wf.WriteLine("FACTURE_ENABLED=" + string.Format("{0}", isFactureEnabled).ToUpper());
                wf.WriteLine("ACTION_AFTER_FACFOURN_UPLOAD=" + actionAfterUploadFacFourn);
                wf.WriteLine("ACTION_AFTER_FACCLIENT_UPLOAD=" + actionAfterUploadFacClient);
                if (!String.IsNullOrEmpty(folderAfterUpload))
                    wf.WriteLine("FOLDER_AFTER_UPLOAD=" + folderAfterUpload);
                if (!String.IsNullOrEmpty(folderAfterUploadFacFourn))
                    wf.WriteLine("FOLDER_AFTER_FACFOURN_UPLOAD=" + folderAfterUploadFacFourn);
                if (!String.IsNullOrEmpty(folderAfterUploadFacClient))
                    wf.WriteLine("FOLDER_AFTER_FACCLIENT_UPLOAD=" + folderAfterUploadFacClient);
                wf.WriteLine("NEWFILES=" + lastNbNewFiles.ToString());
                if (lastNotification != null)
                    wf.WriteLine("LAST_NOTIFICATION=" + lastNotification.Value.ToString("dd/MM/yyyy"));
                if (isSynchro)
                    wf.WriteLine("IS_SYNCHRO=TRUE");
                if (!String.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
                    wf.WriteLine("URL=" + GlobalSettings.UrlServerSeo);
                if (!String.IsNullOrEmpty(GlobalSettings.DateCreationAppairage))
                    wf.WriteLine("DATE_APPAIRAGE=" + GlobalSettings.DateCreationAppairage);
                if (!String.IsNullOrEmpty(GlobalSettings.EmailUserSeo))
                    wf.WriteLine("EMAIL_USER_SEO=" + GlobalSettings.EmailUserSeo);
                if (!String.IsNullOrEmpty(GlobalSettings.DateDerniereRecuperation))
                    wf.WriteLine("DATE_DERNIERE_RECUPERATION=" + GlobalSettings.DateDerniereRecuperation);
                if (!String.IsNullOrEmpty(GlobalSettings.PathScriptApresRecuperation))
                    wf.WriteLine("PATH_SCRIPT=" + GlobalSettings.PathScriptApresRecuperation);
                if (!String.IsNullOrEmpty(GlobalSettings.UrlProxy))
                    wf.WriteLine("PROXY_URL=" + GlobalSettings.UrlProxy);
                if (!String.IsNullOrEmpty(GlobalSettings.PortProxy))
                    wf.WriteLine("PROXY_PORT=" + GlobalSettings.PortProxy);
                if (GlobalSettings.showServiceInstaller)
                    wf.WriteLine("SHOW_SERVICE_INSTALLER=TRUE");
                else
                    wf.WriteLine("SHOW_SERVICE_INSTALLER=FALSE");
                if (GlobalSettings.LancerScriptPostTeletran)
                    wf.WriteLine("SCRIPT_POST_TELETRAN=TRUE");
                if (GlobalSettings.disableDesktopNotification)
                    wf.WriteLine("DISABLE_NOTIFICATIONS=TRUE");
                if (GlobalSettings.skipExtensions != null && GlobalSettings.skipExtensions.Count > 0)
                    wf.WriteLine("SKIP_EXTENSIONS=" + string.Join("|", GlobalSettings.skipExtensions).ToLower());
            }
        }
        /// <summary>
        /// Anchors the pattern as a whole-name regex, matched case-insensitively. Each '*' becomes
        /// a run of characters excluding % / \ &amp; ? , ' ; : ! and -, and every other character,
        /// including '.', keeps its regex meaning. Example: fac*.pdf matches FAC12.PDF but not
        /// fac-12.pdf, because '-' cannot fall inside the star.
        /// </summary>
        public static bool CheckPatternFilename(string pattern, string filename)
        {
            Regex regex = new Regex("^" + pattern + "$", RegexOptions.IgnoreCase);
            if (pattern.IndexOf('*') >= 0)
            {
                string regexFilter = pattern.Replace("*", @"[^\%\/\\\&\?\,\'\;\:\!\-]*");
                regex = new Regex("^" + regexFilter + "$", RegexOptions.IgnoreCase);
            }
            return regex.IsMatch(filename);
        }

        public static List<string> GetFilesFromDirectory(InfoFolder info)
        {
            return GetFilesFromDirectory(info.Path, info.Pattern);
        }
        /// <summary>
        /// Returns the full paths of files directly inside folder, without subfolders. A missing
        /// folder gives an empty list, and a null or empty pattern or *.* accepts every name that
        /// passes the extension filters.
        /// </summary>
        public static List<string> GetFilesFromDirectory(string folder, string pattern = "*.*")
        {
            List<string> retour = new List<string>();
            // si repertoire introuvable
            if (!Directory.Exists(folder))
            {
                // on passe a la suite
                return retour;
            }

            if (pattern == null || pattern.Length == 0)
            {
                pattern = "*.*";
            }
            else
            {
                pattern = pattern.ToLower();
            }

            foreach (string f in Directory.GetFiles(folder))
            {
                string ext = Path.GetExtension(f).ToLower();

                // Extensions are compared lower-cased with their dot. A file with no extension has
                // an empty one, which the default invalid list does not contain.
                if (!GlobalSettings.invalidExtensions.Contains(ext) && !GlobalSettings.skipExtensions.Contains(ext))
                    if (pattern.Equals("*.*") || GlobalSettings.CheckPatternFilename(pattern, Path.GetFileName(f)))
                        retour.Add(f);
            }

            return retour;
        }
        /// <summary>
        /// Cuts the list into consecutive chunks of at most tailleMax items, in order: 23 items
        /// with tailleMax 10 give chunks of 10, 10 and 3. An empty list gives no chunks, and
        /// tailleMax must be positive for the index to advance.
        /// </summary>
        public static List<List<T>> SplitList<T>(List<T> listeInitiale, int tailleMax)
        {
            List<List<T>> retour = new List<List<T>>();
            for (int i = 0; i < listeInitiale.Count; i += tailleMax)
            {
                retour.Add(listeInitiale.GetRange(i, Math.Min(tailleMax, listeInitiale.Count - i)));
            }
            return retour;
        }
        /// <summary>
        /// Starts ScriptPostTeletran.exe from BaseDir once per batch of up to 10 paths, passing
        /// each batch as one quoted argument joined with '|'. It sleeps 5 seconds before every
        /// batch after the first and does not wait for the processes to exit. On any exception it
        /// stops, puts the message and stack trace in err and returns false. An empty list starts
        /// nothing and returns true.
        /// </summary>
        public static bool LanceScriptPostTeletran(List<string> fichiersTraites, ref string err)
        {
            try
            {
                // On lance le script par rafales de 10 fichiers
                var listFilesBySet = SplitList(fichiersTraites, 10);
                bool isFirstScriptSetStarted = false;
                foreach (var filesSet in listFilesBySet)
                {
                    // not the first file set, we have to wait
                    if (!isFirstScriptSetStarted)
                    {
                        isFirstScriptSetStarted = true;
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(5000);
                    }
                    ProcessStartInfo info = new ProcessStartInfo()
                    {
                        UseShellExecute = true,
                        FileName = Path.Combine(BaseDir, "ScriptPostTeletran.exe"),
                        Arguments = "\"" + string.Join("|", filesSet) + "\""
                    };
                    // Process.Start can return null when the shell handles the launch, hence the
                    // null-conditional; Dispose releases only the handle and leaves the process
                    // running.
                    Process.Start(info)?.Dispose();
                }
                return true;
            }
            catch (Exception ex)
            {
                err = ex.Message + ex.StackTrace;
                return false;
            }
        }
        public static int GetNewFilesFromDirectory(string folder, string pattern = "*.*")
        {
            return GetFilesFromDirectory(folder, pattern).Count;
        }

        /// <summary>
        /// Fixed shared folder that holds the ini file and the optional public copy of
        /// settings.config.
        /// </summary>
        public static string BaseDir { get; } = @"C:\Users\Public\LanteNo";
        public static string PathIni { get; } = BaseDir + @"\LanteNo.ini";

        public class IniParams
        {
            public static readonly string FICHIER_CONFIG_DANS_USERS_PUBLIC = "FICHIER_CONFIG_DANS_USERS_PUBLIC";
        }

        public static bool IsFichierConfigDansUserPublic { get; set; } = false;

        /// <summary>
        /// Call this before ReadConfigFile. If no ini file exists it creates one holding a blank
        /// line, which needs BaseDir to exist. A line FICHIER_CONFIG_DANS_USERS_PUBLIC=1 points
        /// CONFIG_FILE at settings.config under BaseDir, first copying the per-user file there when
        /// the public one is missing. Any other value leaves IsFichierConfigDansUserPublic as it
        /// was. Errors come back through err and are not thrown.
        /// </summary>
        public static void ReadLanteNoIniFile(ref string info, ref string err)
        {
            try
            {

                if (!File.Exists(PathIni))
                {
                    using (var sw = new StreamWriter(PathIni))
                    {
                        sw.WriteLine(string.Empty);
                    }
                }
                string[] valiniFileLines = File.ReadAllLines(PathIni);
                if (valiniFileLines == null || valiniFileLines.Length == 0)
                {
                    return;
                }
                foreach (string lineForParams in valiniFileLines)
                {
                    if (!string.IsNullOrEmpty(lineForParams))
                    {
                        if (lineForParams.StartsWith(IniParams.FICHIER_CONFIG_DANS_USERS_PUBLIC))
                        {
                            // Removing the key and '=' leaves only the value, so
                            // FICHIER_CONFIG_DANS_USERS_PUBLIC=1 gives 1.
                            string valeurParams = lineForParams.Replace(IniParams.FICHIER_CONFIG_DANS_USERS_PUBLIC + "=", "");
                            if (!string.IsNullOrEmpty(valeurParams) && valeurParams.Equals("1"))
                            {
                                IsFichierConfigDansUserPublic = true;
                                string pathconfigfichierpublic = @"C:\Users\Public\LanteNo\settings.config";
                                if (!File.Exists(pathconfigfichierpublic))
                                {
                                    var cheminFichierConfig = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo", "settings.config");
                                    if (File.Exists(cheminFichierConfig))
                                    {
                                        File.Copy(cheminFichierConfig, pathconfigfichierpublic, true);
                                    }
                                }
                                // If neither file existed, the flag is turned back off and
                                // CONFIG_FILE stays on the per-user path.
                                if (!File.Exists(pathconfigfichierpublic))
                                {
                                    err = ("FICHIER_PUBLIC_ABSENT cheminFichierConfigPublic:" + pathconfigfichierpublic);
                                    IsFichierConfigDansUserPublic = false;
                                }
                                else
                                {
                                    info = ("CONFIG_FICHIER_PUBLIC cheminFichierConfigPublic:" + pathconfigfichierpublic);
                                    CONFIG_FILE = pathconfigfichierpublic;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                err = e.Message + e.StackTrace;
            }
        }

        /// <summary>
        /// Replaces the whole ini file with one FICHIER_CONFIG_DANS_USERS_PUBLIC line set to 1 or
        /// 0. It changes neither CONFIG_FILE nor IsFichierConfigDansUserPublic; the choice only
        /// takes effect at the next ReadLanteNoIniFile.
        /// </summary>
        public static void SaveFichierIni(ref string err, bool isConfigFileInPublic)
        {
            try
            {
                var textToWrite = IniParams.FICHIER_CONFIG_DANS_USERS_PUBLIC + "=" + (isConfigFileInPublic ? "1" : "0");
                File.WriteAllText(PathIni,textToWrite);
            }
            catch (Exception e)
            {
                err = e.Message + e.StackTrace;
            }


        }
    }
}
