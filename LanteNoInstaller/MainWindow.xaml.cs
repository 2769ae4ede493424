/*
 * Downloads a zip archive, moves the current contents of the public LanteNo folder aside with a
 * .bak suffix, extracts the archive there, starts LanteNo.exe from it, and removes the backups
 * after success. The constructor picks install or update from whether that folder exists, then
 * starts InstallOrUpdateLanteNo, which stops running LanteNo processes and the ServiceLanteNo
 * service, awaits DownloadZipSetup and shows the outcome. Each step is appended to a temporary log
 * file that Ctrl+Shift+L opens. On success a one-second timer counts nbSeconds down and then
 * closes the window.
 */
namespace LanteNoInstaller
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Net;
    using System.IO.Compression;
    using System.Reflection;
    using System.Windows.Input;
    using System.Diagnostics;
    using System.Threading.Tasks;

    /// <summary>
    /// Logique d'interaction pour MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        const string ZIP_PATH   = "LanteNoSetup.zip";
        /// <summary>
        /// Set once in the constructor before the first Log call; each window gets its own new
        /// temporary file.
        /// </summary>
        string PATH_LOG;
        System.Windows.Threading.DispatcherTimer dispatcherTimer;
        bool isInstall;
        /// <summary>
        /// Countdown shown on the close button after success; the button reads 10, then 9 down to 0
        /// on each tick, and the window closes on the tick that shows 0.
        /// </summary>
        int nbSeconds = 10;

        /// <summary>
        /// Walks the chain from the outermost exception to the innermost; one ERROR header carries
        /// the outer message, then every exception in the chain gets its own method, message and
        /// stack-trace block.
        /// </summary>
        void Log(Exception e)
        {
            bool first = true;
            for(; e != null; e = e.InnerException)
            {
                if (first)
                {
                    Log("ERROR " + DateTime.Now + ": " + e.Message);
                    first = false;
                }

                // {0,-20} left-aligns the method name in 20 characters and {2} inserts newlines,
                // so one entry spans three lines; the whole text still goes through Log(string)
                // and gets its INFO prefix.
                Log(string.Format("Method: {0,-20}{2}" +
                       "Error: {1}{2}" +
                       "StackTrace: {3}",
                       e.TargetSite != null ? e.TargetSite.ToString() : "unknown",
                       e.Message,
                       Environment.NewLine,
                       e.StackTrace
                   ));
            }
        }

        /// <summary>
        /// Opens, appends and closes the file for every message so each line reaches disk at once;
        /// any write error is swallowed, so logging never interrupts the install.
        /// </summary>
        void Log(string mex)
        {
            try
            {
                using (StreamWriter w = File.AppendText(PATH_LOG))
                {
                    w.WriteLine("INFO  " + DateTime.Now + ": " + mex);
                }
            }
            catch
            {
            }
        }

        public MainWindow()
        {
            this.InitializeComponent();
            // GetTempFileName creates the empty file immediately, so the Ctrl+Shift+L handler
            // finds it even before anything is logged.
            PATH_LOG = System.IO.Path.GetTempFileName();
            buttonClose.Visibility = Visibility.Hidden;

            // Must run before DownloadZipSetup creates the folder; later code reads only the
            // stored flag.
            isInstall = IsFirstInstall();
            
            if (isInstall)
            {
                labelTitle.Content = "Installation LanteNo";
                Log("Installing LanteNo");
            }
            else
            {
                labelTitle.Content = "Mise à jour LanteNo";
                Log("Updating LanteNo");
            }

            Log("Running " + labelTitle.Content + "...");
            Log("Path: " + System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location));
            // async void: the constructor returns at the first await, so the window shows while
            // the work continues on the UI thread.
            InstallOrUpdateLanteNo();

        }

        /// <summary>
        /// Download
        /// </summary>
        public async Task<string> DownloadZipSetup()
        {
            // GetTempFileName creates an empty file; File.Create below truncates and refills it,
            // and it is deleted after the try whatever the outcome.
            string localZipSetupPath = Path.GetTempFileName();
            // Reassigned before each stage; the catch reports the value last set, e.g. a failure
            // inside ExtractToDirectory yields "ERR:3641".
            string erreurCode        = "3611";
            string returnResult      = string.Empty;
            // The same literal appears in DeleteBakFiles and IsFirstInstall.
            string path              = "C:\\Users\\Public\\LanteNo";


            try
            {
                {
                    labelUpdates.Text = "Récupération des données en cours (1/5) ...";
                    // Awaiting the delay yields to the dispatcher, which lets the new status text
                    // be drawn.
                    await Task.Delay(2000);

                    string url = "http://deploy.example/lanteno/LanteNoSetup.zip";
                    Log("Downloading setup: " + url);

                    WebClient wc = new WebClient();
                    // DownloadData is synchronous: it runs on the UI thread and holds the whole
                    // archive in memory before anything is written.
                    var bytes = wc.DownloadData(url);
                    Log("done!");
                    erreurCode = "3621";

                    {
                        labelUpdates.Text = "Récupération effectuée, veuillez patienter (2/5) ...";
                        await Task.Delay(2000);
                        Log("Saving tmp zip setup: " + localZipSetupPath);
                        // The second argument is the stream buffer size, here the length of the
                        // download.
                        using (FileStream outStream =
                                        File.Create(localZipSetupPath, bytes.Length))
                        {
                            outStream.Write(bytes, 0, bytes.Length);
                        }
                    }
                    Log("done!");

                    // delete old Path
                    if (Directory.Exists("C:\\LanteNo"))
                    {
                        // A failure to remove this old folder is logged and does not stop the
                        // install.
                        try
                        {
                            erreurCode = "3630";
                            labelUpdates.Text = "Suppression version ancienne LanteNo (3/5) ...";
                            Log("Deleting old base directory: C:\\LanteNo");
                            Directory.Delete("C:\\LanteNo", true);
                            Log("done!");
                        }
                        catch(Exception ex)
                        {
                            Log("An error occurs : NO DELETE C:\\LanteNo");
                            Log(ex);
                        }
                    }

                    // First install just creates the folder; an update instead moves the existing
                    // contents aside.
                    if (!Directory.Exists(path))
                    {
                        erreurCode = "3631";
                        labelUpdates.Text = "Création du répertoire LanteNo (3/5) ...";
                        await Task.Delay(2000);
                        Log("Creating base directory: " + path);
                        Directory.CreateDirectory(path);
                        Log("done!");
                    }
                    else
                    {
                        erreurCode = "3632";
                        if (Directory.Exists(path + ".old"))
                        {
                            Log("Deleting LanteNo.old...");
                            Directory.Delete(path + ".old", true);
                            Log("done!");
                        }

                        erreurCode = "3633";
                        // Only top-level files are examined; .ini files keep their names,
                        // everything else is renamed, e.g. LanteNo.exe to LanteNo.exe.bak, so
                        // extracted files do not meet existing names.
                        foreach (string f in Directory.GetFiles(path))
                        {
                            if (!Path.GetExtension(f).ToLower().Equals(".ini"))
                            {
                                var renameFilename = f + ".bak";
                                // File.Move fails if the destination exists, so a backup left by
                                // an earlier run is deleted first.
                                if (File.Exists(renameFilename))
                                {
                                    Log("Deleting " + f + "...");
                                    File.Delete(renameFilename);
                                    Log("done!");
                                }

                                Log("Renaming " + f + " in .bak");
                                File.Move(f, renameFilename);
                                Log("done!");
                            }
                        }

                        System.IO.DirectoryInfo di = new DirectoryInfo(path);
                        // Every subdirectory is renamed, so one already named data.bak becomes
                        // data.bak.bak; DeleteBakFiles later removes both kinds.
                        foreach (DirectoryInfo dir in di.GetDirectories())
                        {
                            var renameDirname = dir.FullName;
                            var newnameDirname = renameDirname + ".bak";
                            if (Directory.Exists(newnameDirname))
                            {
                                Log("Deleting " + newnameDirname + "...");
                                Directory.Delete(newnameDirname, true);
                                Log("done!");
                            }

                            Log("Renaming " + renameDirname);
                            Directory.Move(renameDirname, newnameDirname);
                            Log("done!");
                        }
                    }

                    if (isInstall)
                        labelUpdates.Text = "Installation LanteNo en cours (4/5) ...";
                    else
                        labelUpdates.Text = "Mise à jour LanteNo en cours (4/5) ...";

                    erreurCode = "3641";
                    await Task.Delay(2000);
                    Log("Extracting zip setup: " + localZipSetupPath);
                    // Extracts into the folder whose non-.ini contents were just renamed or which
                    // was just created.
                    ZipFile.ExtractToDirectory(localZipSetupPath, path);
                    Log("done!");

                    erreurCode = "3651";
                    Log("Executing LanteNo: ");
                    // The new LanteNo.exe is started without waiting for it.
                    Process.Start(Path.Combine(path, "LanteNo.exe"));
                    Log("done!");

                    returnResult = "OK";
                }
            }
            catch(Exception e) 
            {
                // The renamed backups stay in place after a failure, because DeleteBakFiles runs
                // only when the result is "OK".
                Log(e);
                returnResult = "ERR:" + erreurCode;
            }

            await Task.Delay(1000);

            // Runs after both success and failure, so the downloaded archive does not remain in
            // the temp folder.
            if (File.Exists(localZipSetupPath))
            {
                erreurCode = "3661";
                Log("Deleting zip setup: " + localZipSetupPath);
                File.Delete(localZipSetupPath);
                Log("done!");
            }

            // Backups are removed only once extraction and launch have both succeeded.
            if (returnResult == "OK")
                DeleteBakFiles();

            return returnResult;
        }

        /// <summary>
        /// Removes top-level files with a .bak extension and subdirectories whose path contains
        /// ".bak"; each failure is logged and the loop goes on with the next entry.
        /// </summary>
        void DeleteBakFiles()
        {
            var pathMaj = "C:\\Users\\Public\\LanteNo";

            if (!Directory.Exists(pathMaj))
                return;

            foreach (string f in Directory.GetFiles(pathMaj))
            {
                if (Path.GetExtension(f).ToLower().Equals(".bak"))
                {
                    try
                    {
                        Log("Deleting " + f);
                        File.Delete(f);
                        Log("done!");
                    }
                    catch (Exception e)
                    {
                        Log(e);
                    }
                }
            }

            System.IO.DirectoryInfo di = new DirectoryInfo(pathMaj);
            foreach (DirectoryInfo dir in di.GetDirectories())
            {
                var dirToDelete = dir.FullName;
                if (dirToDelete.Contains(".bak"))
                {
                    try
                    {
                        Log("Deleting " + dirToDelete);
                        Directory.Delete(dirToDelete, true);
                        Log("done!");
                    }
                    catch (Exception e)
                    {
                        Log(e);
                    }
                }
            }
        }

        /// <summary>
        /// Frees the install folder before it is renamed: kills every process named LanteNo, then
        /// asks ServiceLanteNo to stop if it is running. Any exception is logged and swallowed, so
        /// the download still proceeds.
        /// </summary>
        public void KillProcesses()
        {
            try
            {
                Log("KillProcesses LanteNo...");
                System.Diagnostics.Process[] runningProcesses = System.Diagnostics.Process.GetProcessesByName("LanteNo");
                System.ServiceProcess.ServiceController ctrlMaj;
                if (runningProcesses == null || runningProcesses.Length == 0)
                    Log("No LanteNo running...");
                else
                {
                    // end existing processes
                    foreach (System.Diagnostics.Process process in runningProcesses)
                    {
                        Log("Killing " + process.ProcessName);
                        process.Kill();
                    }
                }

                Log("Searching ServiceLanteNo...");
                // Checks that the service is installed before a controller for it is used.
                ctrlMaj = System.ServiceProcess.ServiceController.GetServices().FirstOrDefault(s => s.ServiceName == "ServiceLanteNo");
                if (ctrlMaj != null)
                {
                    ctrlMaj = new System.ServiceProcess.ServiceController("ServiceLanteNo");
                    Log("ServiceLanteNo:" + ctrlMaj.Status.ToString() );

                    if (ctrlMaj.Status == System.ServiceProcess.ServiceControllerStatus.Running)
                    {
                        Log("Stopping ServiceLanteNo...");
                        // Stop sends the request and returns without waiting for the service to
                        // reach Stopped.
                        ctrlMaj.Stop();
                        Log("done!");
                    }
                }
                else
                    Log("ServiceLanteNo not found.");
            }
            catch (Exception e)
            {
                Log(e);
            }
        }

        /// <summary>
        /// Drives the whole run: preparation text, process and service shutdown, then the outcome
        /// of DownloadZipSetup, which is "OK" or "ERR:" followed by a code.
        /// </summary>
        public async void InstallOrUpdateLanteNo()
        {
            labelUpdates.Text = isInstall ? "Préparation à l'installation..." : "Préparation à la mise à jour...";

            await Task.Delay(2000);

            this.KillProcesses();

            var result = await DownloadZipSetup();

            if(result.Contains("ERR"))
            {
                // The text after the colon is shown, e.g. "ERR:3633" displays 3633; "0000" appears
                // only when no colon part exists.
                labelUpdates.Text = "Un problème est intervenu (erreur : " + (result != null && result.Split(':').Length > 1 ? result.Split(':')[1] : "0000") + ").";
                progressBarUpdate.IsIndeterminate = false;
                progressBarUpdate.Value = 100;
                progressBarUpdate.Foreground = System.Windows.Media.Brushes.IndianRed;
                buttonClose.Content = "Fermer";
                buttonClose.Visibility = Visibility.Visible;

            }
            else
            {
                labelUpdates.Text = isInstall ? "Installation terminée avec succès." : "Mise à jour terminée avec succès.";
                progressBarUpdate.IsIndeterminate = false;
                progressBarUpdate.Value = 100;

                // Postfix decrement: the button shows 10 and nbSeconds becomes 9 before the first
                // tick.
                buttonClose.Content = "Ok (" + nbSeconds-- + ")";
                buttonClose.Visibility = Visibility.Visible;

                dispatcherTimer = new System.Windows.Threading.DispatcherTimer();
                dispatcherTimer.Tick += new EventHandler(dispatcherTimer_Tick);
                dispatcherTimer.Interval = new TimeSpan(0, 0, 1);
                dispatcherTimer.Start();
            }
        }

        /// <summary>
        /// Each tick shows the current value, then decrements; after showing 0 the value drops to
        /// -1 and the window closes.
        /// </summary>
        private void dispatcherTimer_Tick(object sender, EventArgs e)
        {
            buttonClose.Content ="Ok (" + nbSeconds-- + ")";

            if (nbSeconds < 0)
                Close();
        }

        /// <summary>
        /// The existence of the public folder decides between install and update.
        /// </summary>
        bool IsFirstInstall()
        {
            return !Directory.Exists("C:\\Users\\Public\\LanteNo");
        }

        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // Debug mode : Ctrl + Shift + L
            if (e.Key == Key.L && (Keyboard.Modifiers & (ModifierKeys.Control | ModifierKeys.Shift)) == (ModifierKeys.Control | ModifierKeys.Shift))
            {
                // Process.Start on the log path opens the file with whatever program is associated
                // with its extension; failures are only logged.
                if (File.Exists(PATH_LOG))
                {
                    try
                    {
                        Process.Start(PATH_LOG);
                    }
                    catch (Exception ex)
                    {
                       Log(ex);
                    }
                }
                else
                    MessageBox.Show("Aucune log n'a été trouvée.", "Logs", MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
        }

        private void buttonClose_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
