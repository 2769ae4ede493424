/*
 * Shows progress while a base64-encoded zip received by the constructor is decoded to a temp file
 * and extracted to a temp folder. Each extracted file is then copied into every configured return
 * folder whose type setting matches the file's extension. The constructor starts Execute at once.
 * Execute awaits ExecuteAsync, which returns "OK" or "ERR:" plus a stage code, and then shows the
 * outcome and runs optional post-processing scripts. On success, a one-second timer counts down
 * and closes the form. ExecuteAsync fills fichiersTraites and nbDownloadedFiles, and Execute reads
 * them afterwards.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using System.IO.Compression;
using System.Threading.Tasks;
using LanteNoDll;

namespace LanteNo
{
    public partial class WindowDownloadZip : Form
    {
        private System.Windows.Forms.Timer timer;
        /// <summary>
        /// Seconds left before the form closes itself; it drops by one on each one-second tick.
        /// </summary>
        private int nbSeconds = 10;
        private string zip;
        /// <summary>
        /// Destination path of each copy made; a file copied into two folders appears twice.
        /// </summary>
        private List<string> fichiersTraites = new List<string>();
        /// <summary>
        /// Counts source files copied into at least one folder, not the number of copies made.
        /// </summary>
        public int nbDownloadedFiles = 0;

        public WindowDownloadZip(string zip)
        {
            InitializeComponent();
            // Stays hidden until Execute has finished, whatever the outcome.
            this.buttonClose.Visible = false;
            this.zip = zip;
            // Execute is async void: it runs synchronously only until the first await inside
            // ExecuteAsync, then the constructor returns and the rest continues on the UI thread.
            this.Execute();
        }

        private async void Execute()
        {
            var result = await ExecuteAsync();

            if (result.Equals("OK"))
            {
                // The wording follows the count: more than 1 gives "N fichiers récupérés", 0 gives
                // "aucun fichier récupéré", and 1 gives "un fichier récupéré".
                labelInfo.Text = @"La synchronisation est terminée avec succès : " + (nbDownloadedFiles > 1 ? "" + nbDownloadedFiles + " fichiers récupérés" : (nbDownloadedFiles == 0 ? "aucun fichier récupéré" : "un fichier récupéré")) + ".";
                progressBarUpdate.Style = ProgressBarStyle.Blocks;
                progressBarUpdate.Value = 100;

                // The script runs only if its file exists; a failure to launch it is only logged
                // and does not change the success message.
                if (File.Exists(GlobalSettings.PathScriptApresRecuperation))
                {
                    try
                    {
                        LanteNoLogger.MyLogger.Info("Lancement script : " + GlobalSettings.PathScriptApresRecuperation, false);

                        System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo
                        {
                            FileName = GlobalSettings.PathScriptApresRecuperation,
                            UseShellExecute = true
                        });

                        LanteNoLogger.MyLogger.Info("ok", false);
                    }
                    catch (Exception exc)
                    {
                        LanteNoLogger.MyLogger.Error(exc);
                    }
                }

                // Runs only when the setting is on and at least one copy was made; msg receives
                // the error text through ref.
                if (GlobalSettings.LancerScriptPostTeletran && fichiersTraites.Count > 0)
                {
                    LanteNoLogger.MyLogger.InfoService("Lancement ScriptPostTeletran.exe...");
                    string msg = "";
                    if (GlobalSettings.LanceScriptPostTeletran(fichiersTraites, ref msg))
                    {
                        LanteNoLogger.MyLogger.InfoService("OK !");
                    }
                    else
                    {
                        LanteNoLogger.MyLogger.InfoService("ERROR");
                        LanteNoLogger.MyLogger.InfoService(msg);
                    }
                }

                // Shows the starting count before the first tick.
                buttonClose.Text = "Ok (" + nbSeconds + ")";

                timer = new Timer();
                timer.Tick += new EventHandler(timerProcessor);
                timer.Interval = 1000;
                timer.Start();
            }
            else
            {
                Application.EnableVisualStyles();
                // "ERR:2531" splits on ':' into two parts, so "2531" is shown; a result without a
                // colon shows "0000".
                labelInfo.Text = @"Un problème est intervenu (erreur : " + (result != null && result.Split(':').Length > 1 ? result.Split(':')[1] : "0000") + ").";
                progressBarUpdate.Style = ProgressBarStyle.Blocks;
                progressBarUpdate.Value = 100;
                progressBarUpdate.ForeColor = System.Drawing.Color.IndianRed;
            }

            this.buttonClose.Visible = true;
        }

        private void timerProcessor(object obj, EventArgs args)
        {
            nbSeconds--;
            // The timer is stopped during each tick and re-enabled after the label update;
            // starting from 10, the form closes on the tenth tick, about ten seconds later.
            timer.Stop();

            if (nbSeconds == 0)
            {
                timer.Dispose();
                this.Close();
                return;
            }

            buttonClose.Text = "Ok (" + nbSeconds + ")";
            timer.Enabled = true;
        }

        private async Task<string> ExecuteAsync()
        {
            // Holds the code of the stage in progress. It is reassigned before each stage, and the
            // catch returns "ERR:" plus this code, so a base64 failure gives "ERR:2511".
            string error = "2511";
            // GetTempFileName already creates an empty file; File.Create below overwrites it.
            string tmpZip = Path.GetTempFileName();
            // A random folder name without an extension under the temp path.
            string tmpDirectory = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(Path.GetRandomFileName()));
            try
            {
                labelInfo.Text = @"Téléchargement du zip en cours...";

                await Task.Delay(500);

                LanteNoLogger.MyLogger.Info("Conversion FromBase64 du zip...", false);
                byte[] bytes = Convert.FromBase64String(zip);
                LanteNoLogger.MyLogger.Info("ok", false);

                //Création du tmp
                LanteNoLogger.MyLogger.Info("Création du répertoire tmp : " + tmpDirectory, false);
                error = "2522";
                Directory.CreateDirectory(tmpDirectory);
                LanteNoLogger.MyLogger.Info("ok", false);

                LanteNoLogger.MyLogger.Info("Création du fichier temporaire zip : " + tmpZip, false);
                error = "2521";
                using (FileStream fs = File.Create(tmpZip))
                {
                    fs.Write(bytes, 0, bytes.Length);
                }
                LanteNoLogger.MyLogger.Info("ok", false);

                // vidage dossier tmp
                error = "2522";
                LanteNoLogger.MyLogger.Info("Vidage du dossier tmp " + tmpDirectory + "...", false);
                DirectoryInfo di = new DirectoryInfo(tmpDirectory);

                // ExtractToDirectory throws when a target file already exists, so the folder is
                // emptied first.
                foreach (FileInfo file in di.GetFiles())
                {
                    file.Delete();
                }
                foreach (DirectoryInfo dir in di.GetDirectories())
                {
                    dir.Delete(true);
                }
                LanteNoLogger.MyLogger.Info("ok", false);

                await Task.Delay(1000);

                //Extraction du zip dans Tmp
                LanteNoLogger.MyLogger.Info("Extraction du zip...", false);
                error = "2531";
                ZipFile.ExtractToDirectory(tmpZip, tmpDirectory);
                LanteNoLogger.MyLogger.Info("ok", false);

                labelInfo.Text = @"Traitement en cours...";

                await Task.Delay(1000);

                //Liste des fichiers
                error = "2541";
                // Only top-level files are processed; files extracted into subfolders of the zip
                // are ignored.
                foreach (string fichier in Directory.GetFiles(tmpDirectory))
                {
                    LanteNoLogger.MyLogger.Info("Traitement fichier : " + fichier, false);
                    labelInfo.Text = @"Traitement fichier :" + fichier;
                    // The extension is upper-cased without the dot, then "EXT" is replaced with
                    // "REL": "a.ext" gives "REL". Because Replace works on substrings, "TEXT"
                    // would become "TREL".
                    string typeFichier = Path.GetExtension(fichier).Replace(".", "").ToUpper();
                    typeFichier = typeFichier.Replace("EXT", "REL");
                    bool recupere = false;
                    // Every configured folder is checked, so one file can be copied several times;
                    // File.Copy overwrites an existing destination.
                    foreach (LanteNoDll.Models.InfoFolderRetour infoFolder in GlobalSettings.foldersRetour)
                    {
                        // On recopie si le type du fichier (REL ou AGRE) correspond a celui configuré dans les fichierRetour ou si le parametrage dans folderRetour est TOUS 
                        if (infoFolder.TypeFichierShort.Equals("TOUS") || infoFolder.TypeFichierShort.Equals(typeFichier))
                        {
                            string urlDestination = Path.Combine(infoFolder.FolderPath, Path.GetFileName(fichier));
                            LanteNoLogger.MyLogger.Info("Copie " + fichier + " vers " + urlDestination + "...", false);
                            File.Copy(fichier, urlDestination, true);
                            LanteNoLogger.MyLogger.Info("ok", false);
                            fichiersTraites.Add(urlDestination);
                            recupere = true;
                        }
                        else
                        {
                            LanteNoLogger.MyLogger.Info("Ignoré (TypeFichierShort=" + infoFolder.TypeFichierShort + ")", false);
                        }
                    }
                    // A file is counted once however many folders received it.
                    if (recupere)
                        nbDownloadedFiles++;
                    await Task.Delay(250);
                }

                LanteNoLogger.MyLogger.Info("Analyse terminée avec succès : " + nbDownloadedFiles + " fichier(s) copié(s)", false);
                // The retrieval date is saved and the configuration rewritten only when every file
                // has been processed.
                LanteNoDll.GlobalSettings.DateDerniereRecuperation = DateTime.Now.ToString();
                LanteNoDll.GlobalSettings.UpdateConfigFile();
                return "OK";
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.Error(ex);
                return "ERR:" + error;
            }
            finally
            {
                // Runs on success and on failure alike. The returned string is already fixed by
                // this point, so the codes set here do not change what the caller receives.
                LanteNoLogger.MyLogger.Info("Suppression du fichier tmp : " + tmpZip, false);
                error = "2551";
                if (File.Exists(tmpZip))
                {
                    File.Delete(tmpZip);
                    LanteNoLogger.MyLogger.Info("ok", false);
                }
                else
                {
                    LanteNoLogger.MyLogger.Info("no", false);
                }

                LanteNoLogger.MyLogger.Info("Suppression du répertoire tmp : " + tmpDirectory, false);
                error = "2561";
                if (Directory.Exists(tmpDirectory))
                {
                    Directory.Delete(tmpDirectory, true);
                    LanteNoLogger.MyLogger.Info("ok", false);
                }
                else
                {
                    LanteNoLogger.MyLogger.Info("no", false);
                }
            }
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // Ctrl+Shift+L opens the log file with its associated program, or shows a message box
            // if no log exists.
            if (e.Control && e.Shift && (e.KeyCode == Keys.L))
            {
                if (File.Exists(LanteNoLogger.MyLogger.PATH_LOG))
                {
                    try
                    {
                        System.Diagnostics.Process.Start(LanteNoLogger.MyLogger.PATH_LOG);
                    }
                    catch (System.Exception exc) { LanteNoLogger.MyLogger.Error(exc); }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Aucune log n'a été trouvée.", "Logs", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                }
            }
        }
    }
}
