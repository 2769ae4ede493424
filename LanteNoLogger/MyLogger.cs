/*
 * Static helpers that append text lines to two kinds of log file. Error and Info write to the
 * general log at PATH_LOG. The Service methods write to a task log held in _LOG_FILE. That task
 * log is either picked per task type and day by SetFichierLog or, on first need, resolved by
 * CheckServiceLogFile to a fixed public folder, where it is rotated once past 1 MiB. When a write
 * to the general log fails, LogExtreme switches PATH_LOG to a temporary file once and records a
 * FATAL line there. To get a per-task file, call SetFichierLog before any Service method, because
 * whichever path is stored first is reused for the rest of the process.
 */
using System;
using System.IO;
using System.Threading;

namespace LanteNoLogger
{
    public static class MyLogger
    {
        /// <summary>
        /// Error and Info never create this folder; if it is missing, File.AppendText throws and
        /// the message goes through LogExtreme.
        /// </summary>
        public static string PATH_DIR_LOG = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log");
        /// <summary>
        /// Mutable: LogExtreme replaces it with a temporary file name, and the check for
        /// "LanteNo.log" in the path limits that swap to one time.
        /// </summary>
        public static string PATH_LOG = Path.Combine(PATH_DIR_LOG, @"LanteNo.log");

        /// <summary>
        /// Empty means no task log is chosen yet; once set, CheckServiceLogFile returns it
        /// unchanged.
        /// </summary>
        static string _LOG_FILE = string.Empty;

        //**********************************************************
        // gere les exceptions avec inner
        public static void Error(Exception e)
        {
            // Walks the exception and its InnerException chain, outermost first; an exception with
            // one inner yields one header line plus two detail blocks.
            bool first = true;

            for (Exception ex = e; ex != null; ex = ex.InnerException)
            {
                //*** 1
                if (first)
                {
                    first = false;
                    // The header uses the outermost message e.Message with local time, written
                    // once before the detail blocks.
                    Error("ERROR " + DateTime.Now.ToString() + ": " + e.Message);
                }

                //*** 2
                Error(string.Format("Method: {0,-20}{2}Error: {1}{2}StackTrace: {3}",
                       ex.TargetSite != null ? ex.TargetSite.ToString() : "unknown",
                       ex.Message,
                       Environment.NewLine, ex.StackTrace));
            }
        }

        public static void SetFichierLog(string typeTache)
        {
            string pathLogTache = string.Empty;
            // Matching is exact and case sensitive; any other value, including null, falls to the
            // default file. "RETOUR" gives ServiceTask_Retour_ followed by today's yyyy-MM-dd date
            // and ".txt".
            switch (typeTache)
            {

                case "ALLER":
                    pathLogTache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"log", @"ServiceTask_Aller_" + DateTime.Today.ToString("yyyy-MM-dd") + ".txt");
                    break;
                case "RETOUR":
                    pathLogTache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"log", @"ServiceTask_Retour_" + DateTime.Today.ToString("yyyy-MM-dd") + ".txt");
                    break;
                case "FACFOURN":
                    pathLogTache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"log", $@"ServiceTask_FactureFournisseur_{DateTime.Today:yyyy-MM-dd}.txt");
                    break;
                case "FACCLIENT":
                    pathLogTache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"log", $@"ServiceTask_FactureClient_{DateTime.Today:yyyy-MM-dd}.txt");
                    break;

                default:
                    pathLogTache = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"log", @"ServiceTask_TouteAction_" + DateTime.Today.ToString("yyyy-MM-dd") + ".txt");
                    break;
            }

            // Creating the file here also creates the log folder, which the later appends need.
            if (!File.Exists(pathLogTache))
            {
                CreerFichier(pathLogTache);
            }

            // Stored even if CreerFichier gave up, and the date is fixed now, so after midnight
            // lines keep going to the earlier day's file until this is called again.
            _LOG_FILE = pathLogTache;
        }


        /// <summary>
        /// Creer fichier
        /// </summary>
        /// <param name="filePath"></param>
        private static void CreerFichier(string filePath)
        {
            // Up to five attempts with no pause between them; each failure is passed to
            // LogExtreme.
            int TotalTentative = 5;
            int Tentative = 0;
            string dirname = Path.GetDirectoryName(filePath);
            // Records which step was running, so a failure message names whether the folder or the
            // file could not be made.
            string action = string.Empty;

            while (Tentative < TotalTentative)
            {
                Tentative++;
                try
                {
                    action = "création dossier";
                    if (!Directory.Exists(dirname))
                    {
                        Directory.CreateDirectory(dirname);
                    }

                    action = "création fichier";
                    if (!File.Exists(filePath))
                    {

                        // The empty using block only creates the file and releases its handle at
                        // once.
                        using (FileStream fs = File.Create(filePath))
                        {
                        }

                    }


                }
                catch (Exception ex)
                {
                    LogExtreme($"Tentative {Tentative}/{TotalTentative} > Erreur {action} > {ex.Message} {ex.StackTrace}");
                    continue;
                }

                // Reached only when the try completed, ending the retry loop after the first
                // success.
                break;
            }
        }



        /// <summary>
        /// Print message to file defined in PATH_LOG
        /// </summary>
        /// <param name="mex"></param>
        public static void Error(string mex)
        {
            try
            {
                // File.AppendText creates the file if it is absent but not its folder.
                using (StreamWriter logFile = File.AppendText(PATH_LOG))
                {
                    logFile.WriteLine(mex);
                }
            }
            catch
            {
                LogExtreme(mex);
            }
        }

        /// <summary>
        /// Print message to file defined in PATH_LOG
        /// </summary>
        /// <param name="mex"></param>
        public static void Info(string mex, bool withEnding = false)
        {
            try
            {
                using (StreamWriter logFile = File.AppendText(PATH_LOG))
                {
                    // Info lines carry an "INFO" tag and local time; Error(string) writes the text
                    // with no prefix.
                    logFile.WriteLine("INFO  " + DateTime.Now.ToString() + ": " + mex);
                    if (withEnding)
                        logFile.WriteLine("------------------------------------");
                }
            }
            catch
            {
                LogExtreme(mex, withEnding);
            }
        }

        /// <summary>
        /// Reached only through LogExtreme; its own failures are swallowed, so nothing is logged
        /// beyond this point.
        /// </summary>
        private static void Fatal(string mex, bool withEnding = false)
        {
            try
            {
                using (StreamWriter logFile = File.AppendText(PATH_LOG))
                {
                    logFile.WriteLine("FATAL  " + DateTime.Now.ToString() + ": " + mex);
                    if (withEnding)
                        logFile.WriteLine("------------------------------------");
                }
            }
            catch { }
        }

        private static void LogExtreme(string mex, bool withEnding = false)
        {
            // After the swap the path is a temporary name without "LanteNo.log", so later calls
            // here do nothing, and all later Error and Info output goes to that temporary file.
            if (PATH_LOG.Contains("LanteNo.log"))
            {
                PATH_LOG = Path.GetTempFileName();
                Fatal(mex, withEnding);
            }
        }



        private static string CheckServiceLogFile()
        {
            // A path chosen earlier, by SetFichierLog or an earlier call, wins, so the fixed
            // folder and the rotation below are used only on first resolution.
            if (!string.IsNullOrEmpty(_LOG_FILE))
            {
                return _LOG_FILE;
            }

            string baseDir = @"C:\Users\Public\LanteNo";
            try
            {
                string logDir = Path.Combine(baseDir, "log");
                string logFile = Path.Combine(logDir, "ServiceTask.log");

                // Créer dossier si inexistant
                if (!Directory.Exists(logDir))
                    Directory.CreateDirectory(logDir);

                // Créer fichier si inexistant
                if (!File.Exists(logFile))
                {
                    using (var fs = File.Create(logFile)) { }
                }

                FileInfo fi = new FileInfo(logFile);
                // Above 1,048,576 bytes the log becomes ServiceTask.log.1, replacing any older
                // archive, so only one generation is kept.
                if (fi.Length > 1024 * 1024) // taille max dépassée
                {
                    string archive = logFile + ".1";

                    if (File.Exists(archive))
                        File.Delete(archive);

                    File.Move(logFile, archive);

                    using (var fs = File.Create(logFile)) { }
                }

                _LOG_FILE = logFile;
                return logFile;
            }
            catch (Exception ex)
            {
                // Writes the full exception chain to a temporary file and throws with its path;
                // AddLog and ErrorService(Exception) catch this and fall back to LogExtreme.
                string tempFile = Path.GetTempFileName();
                string log = "";
                for (Exception exc = ex; exc != null; exc = exc.InnerException)
                {
                    log += string.Format("Method: {0,-20}{2}Error: {1}{2}StackTrace: {3}",
                           exc.TargetSite != null ? exc.TargetSite.ToString() : "unknown",
                           exc.Message,
                           Environment.NewLine, exc.StackTrace);
                }
                File.WriteAllText(tempFile, log);
                throw new Exception("Impossible d'écrire dans le fichier de log (voir " + tempFile + ")");
            }
        }

        public static void InfoService(string mex)
        {
            // Service lines get a three-letter level tag here and a timestamp in AddLog, for
            // example "2 tags: INF, ERR, WRN, DBG" share one format.
            AddLog("INF " + mex);
        }

        private static void AddLog(string mex)
        {
            try
            {
                // The call sets _LOG_FILE, which the write loop then reads.
                string file = CheckServiceLogFile();
                string txt = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + mex;
                // Five attempts with a one-second sleep after each failure, so a locked file can
                // block the caller about five seconds before the line is dropped without further
                // logging.
                int retry = 5;
                int tentative = 0;
                while (tentative < retry)
                {
                    tentative++;
                    try
                    {
                        using (var logFile = File.AppendText(_LOG_FILE))
                        {
                            logFile.WriteLine(txt);
                            // Leaving the loop from inside the using still disposes the writer,
                            // which flushes the line.
                            break;
                        }
                    }
                    catch { System.Threading.Thread.Sleep(1000); }
                }
            }
            catch
            {
                LogExtreme(mex);
            }
        }

        public static void ErrorService(string mex)
        {
            AddLog("ERR " + mex);
        }

        public static void WarningService(string mex)
        {
            AddLog("WRN " + mex);
        }

        public static void ErrorService(Exception e)
        {
            try
            {
                // Writes the whole exception chain through one open writer, with no retry, unlike
                // AddLog.
                using (var logFile = File.AppendText(CheckServiceLogFile()))
                {
                    bool first = true;
                    for (Exception ex = e; ex != null; ex = ex.InnerException)
                    {
                        //*** 1
                        if (first)
                        {
                            first = false;
                            // The header carries the outer message and its stack trace, which the
                            // first detail block repeats.
                            logFile.WriteLine("ERR " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + e.Message + " " + e.StackTrace);
                        }

                        //*** 2
                        logFile.WriteLine(string.Format("Method: {0,-20}{2}Error: {1}{2}StackTrace: {3}",
                               ex.TargetSite != null ? ex.TargetSite.ToString() : "unknown",
                               ex.Message,
                               Environment.NewLine, ex.StackTrace));
                    }
                }
            }
            catch
            {
                // Only the outer message reaches the fallback; inner exceptions and stack traces
                // are lost there.
                LogExtreme(e.Message);
            }
        }

        public static void DebugService(string mex)
        {
            AddLog("DBG " + mex);
        }
    }
}
