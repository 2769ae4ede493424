/*
 * Lets the user set up and manage LanteNo's scheduled tasks and the invoice folders they watch,
 * from this settings form. The install buttons build a ParametersTaskInstaller from the form's
 * controls and check it with VerifyParametres, which fills in defaults and rejects unusable input.
 * Only if that check passes does InstallationTachePlanifiee ask for credentials and register a
 * Windows Task Scheduler task that runs LanteNoService.exe. Other handlers fill the supplier and
 * customer invoice folder tables, validate grid edits, and switch settings.config between the
 * public folder and the user's local application data folder, keeping GlobalSettings and the
 * on-screen path in step.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.ServiceProcess;
using System.Security.Principal;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using LanteNoDll;
using Microsoft.Win32.TaskScheduler;

namespace LanteNo
{
    public partial class WindowParametrage : Form
    {
        /// <summary>
        /// Checks the task parameters and fixes some of them in place; returns false only when the
        /// task cannot be installed. The caller must pass the same object on to
        /// InstallationTachePlanifiee, because the defaults written here are what that method
        /// reads.
        /// </summary>
        private static bool VerifyParametres(ParametersTaskInstaller parametres)
        {
            // A missing time falls back to 8:30:00 rather than failing.
            if (parametres.Heure == null)
            {
                parametres.Heure = "8:30:00";
            }

            // The day mask has one character per day, Monday first. Null or any length other than
            // 7 is replaced by "1111111", which means every day.
            if (parametres.Jours == null || parametres.Jours.Length != 7)
            {
                parametres.Jours = "1111111";
            }
            else
            {
                // A well-formed mask with no day selected is the one day case that is rejected,
                // since a weekly trigger with no days would never fire.
                if (parametres.Jours.Equals("0000000"))
                {
                    LanteNoLogger.MyLogger.Error("Impossible d'installer la tâche : aucun jour n'a été spécifié");
                    return false;
                }
            }

            int heure = 8;
            int minute = 30;
            int second = 0;
            int interval = parametres.Interval;

            // The time must split into exactly three parts on ':'. For example "8:30" gives two
            // parts and is rejected, while "08:30:00" passes. A part that does not parse as a
            // number does not cause a rejection.
            string[] tabTimes = parametres.Heure.Split(':');
            if (tabTimes.Length != 3)
            {
                LanteNoLogger.MyLogger.Error("Impossible d'installer la tâche : Format invalide " + parametres.Heure + " (requis hh:MM:ss)");
                return false;
            }

            if (!int.TryParse(tabTimes[0], out heure)) heure = 8;
            if (!int.TryParse(tabTimes[1], out minute)) minute = 30;
            if (!int.TryParse(tabTimes[2], out second)) second = 0;

            // The interval is in minutes and kept only if it is between 1 and 1440, one day. For
            // example the 0 that the invoice buttons pass becomes 5, and 1440 is kept.
            if (parametres.Interval < 1 || parametres.Interval > 1440)
            {
                interval = 5;
            }
            parametres.Interval = interval;

            return true;
        }


        /// <summary>
        /// Asks the user for credentials, then creates or updates a named task with a weekly
        /// trigger and an action that starts the service. Returns true only after registration
        /// succeeds. Returns false if the user cancels or if any Task Scheduler call throws; in
        /// that case the error is logged and shown.
        /// </summary>
        private static bool InstallationTachePlanifiee(ParametersTaskInstaller parametres)
        {
            string typeTache = parametres.Type;
            string jours = parametres.Jours;
            string heure = parametres.Heure;
            int interval = parametres.Interval;

            LanteNoLogger.MyLogger.Info("Installation tâche planifiée...");

            WindowLogin wl = new WindowLogin(WindowsIdentity.GetCurrent().Name.Replace("\\", "."));
            // The form is made visible when it loads. ShowDialog blocks until the user closes it.
            wl.Load += new EventHandler((sender, e) => { (sender as WindowLogin).Visible = true; });
            wl.ShowDialog();

            // The credentials are read before the form is disposed. A null result means the user
            // left the dialog without giving credentials.
            var credentials = wl.GetCredentials();
            wl.Dispose();
            if (credentials == null)
            {
                LanteNoLogger.MyLogger.Info("Installation tâche planifiée arrétée par l'utilisateur.");
                return false;
            }

            LanteNoLogger.MyLogger.Info("MODE " + credentials.TypeInstall.ToString() + "...");

            try
            {
                using (TaskService tasksService = new TaskService())
                {
                    string taskName = "LanteNoTask";
                    string subTypeUserFriendly = string.Empty;
                    // The task type chooses the registered task name, so each type has its own
                    // task and re-installing one type replaces only that task. For example
                    // FACFOURN gives LanteNoTaskFactureFournisseur. An unknown type reuses the
                    // sens aller name, but the raw type is still passed to the service as its
                    // argument.
                    switch (typeTache)
                    {
                        case "ALLER": taskName += "SensAller"; subTypeUserFriendly = "sens aller"; break;
                        case "RETOUR": taskName += "SensRetour"; subTypeUserFriendly = "sens retour"; break;
                        case "FACFOURN": taskName += "FactureFournisseur"; subTypeUserFriendly = "facture fournisseur"; break;
                        case "FACCLIENT": taskName += "FactureClient"; subTypeUserFriendly = "facture client"; break;
                        default: taskName += "SensAller"; subTypeUserFriendly = "sens aller"; break;
                    }

                    TaskDefinition tsd = tasksService.NewTask();

                    LanteNoLogger.MyLogger.Info("Création des informations de la tâche en cours...");

                    tsd.RegistrationInfo.Description = "LanteNo tâche planifiée : permet la synchronisation des fichiers bancaires ("+ subTypeUserFriendly + ") avec votre solution.";
                    tsd.RegistrationInfo.Author = "JalmeRa";
                    tsd.RegistrationInfo.Date = DateTime.Now;
                    tsd.RegistrationInfo.Version = new Version(1, 2);
                    LanteNoLogger.MyLogger.Info("Déclencheur en cours de création....");

                    // The weekly trigger starts at DateDepart. The selected days are added below.
                    WeeklyTrigger trigger = new WeeklyTrigger();
                    trigger.StartBoundary = parametres.DateDepart;

                    // The full mask maps directly to AllDays. Otherwise the flags start at none
                    // and each '1' adds its day. For example "1010100" gives Monday, Wednesday and
                    // Friday. Index 0 is Monday, matching the order in which the install buttons
                    // build the mask.
                    if (jours.Equals("1111111"))
                    {
                        trigger.DaysOfWeek = DaysOfTheWeek.AllDays;
                    }
                    else
                    {
                        trigger.DaysOfWeek = (DaysOfTheWeek)0;

                        if (jours[0].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Monday;
                        if (jours[1].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Tuesday;
                        if (jours[2].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Wednesday;
                        if (jours[3].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Thursday;
                        if (jours[4].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Friday;
                        if (jours[5].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Saturday;
                        if (jours[6].Equals('1')) trigger.DaysOfWeek = trigger.DaysOfWeek | DaysOfTheWeek.Sunday;
                    }

                    tsd.Triggers.Add(trigger);

                    // Only the ALLER type gets a second, daily trigger that repeats every interval
                    // minutes. It is given a zero repetition duration and stopAtDurationEnd set to
                    // false. The other types run only on the weekly trigger, so their interval has
                    // no effect.
                    if (typeTache.Equals("ALLER"))
                    {
                        DailyTrigger daily = new DailyTrigger();
                        daily.StartBoundary = parametres.DateDepart;
                        daily.Repetition = new RepetitionPattern(new TimeSpan(0, interval, 0), new TimeSpan(0, 0, 0), false);
                        tsd.Triggers.Add(daily);                     
                    }


                    LanteNoLogger.MyLogger.Info("Paramétrage des actions...");

                    // The task always runs the service executable from the public LanteNo
                    // folder, whatever folder this settings tool runs from. The task type is
                    // passed as the "-TASK" argument so the service knows which sync to perform.
                    ExecAction action = new ExecAction(System.IO.Path.Combine(@"C:\Users\Public\LanteNo", "LanteNoService.exe"), "-TASK " + typeTache);
                    tsd.Actions.Add(action);

                    LanteNoLogger.MyLogger.Info("Registration en cours...");
                    // With a Windows account, the password is stored with the task
                    // (TaskLogonType.Password) so the task can run when that user is not logged
                    // on. Otherwise the task is registered as LOCAL SYSTEM (the SYSTEM service
                    // account), which runs it whether or not anyone is logged on.
                    if (credentials.TypeInstall == TypeUserTask.USER_WINDOW)
                    {
                        LanteNoLogger.MyLogger.Info("Registration tâche avec les droits de l'utilisateur Windows : " + credentials.Username + " (domaine " + credentials.Domain + ")");
                        string userName = credentials.Domain + @"\" + credentials.Username;
                        tasksService.RootFolder.RegisterTaskDefinition(taskName, tsd, TaskCreation.CreateOrUpdate, userName, credentials.Password, TaskLogonType.Password);
                    }
                    else
                    {
                        LanteNoLogger.MyLogger.Info("Registration tâche avec les droits LOCAL SYSTEM");
                        tasksService.RootFolder.RegisterTaskDefinition(taskName, tsd, TaskCreation.CreateOrUpdate, "SYSTEM", null, TaskLogonType.ServiceAccount);
                    }

                    // The success message is shown before returning true; the caller then updates
                    // its own labels.
                    LanteNoLogger.MyLogger.Info("Installation terminé !");
                    MessageBox.Show("La tâche planifiée (" + subTypeUserFriendly + ") a bien été enregistrée.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    return true;
                }

            }
            catch (Exception e)
            {
                // The exception's message is shown to the user as it is, and the method then falls
                // through to return false.
                LanteNoLogger.MyLogger.Error(e);
                MessageBox.Show("La tâche planifiée n'a pas été créée : " + e.Message, "Impossible de créer une tâche", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return false;
        }

        // onglet de sélection
        private void tabControlParametrage_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Tab indexes are hard-coded, so reordering the tabs changes which branches run.
            int indexTab = (sender as TabControl).SelectedIndex;

            // Shows which settings.config is in use, based on the public/local radio button. The
            // same two paths are built in rbFichierConf_Public_CheckedChanged and
            // buttonOuvrirConfigFile_Click.
            if(indexTab == 6) // Paramétrage audit log
            { 
                string pathConfigFileUtilised = string.Empty;
                if (rbFichierConf_Public.Checked) pathConfigFileUtilised = @"C:\Users\Public\LanteNo\settings.config";
                else pathConfigFileUtilised = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo", "settings.config");
                txtCheminConfigFile.Text = pathConfigFileUtilised;
            }

            // Tabs 3 and 4 need a pairing with the web platform, detected by a non-empty
            // UrlServerSeo. The return only ends this handler; the tab the user chose stays
            // selected.
            if (indexTab == 3 || indexTab == 4)
            {
                if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
                {
                    MessageBox.Show("Avant d'installer un service ou créer une tâche planifiée, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
        }

        /// <summary>
        /// Asks Control Panel for its schedtasks item. A failure to start it is only logged.
        /// </summary>
        private void showTaskScheduler_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("Control", "schedtasks");
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.Error(ex);
            }
        }

        /// <summary>
        /// The executable is given by a relative name, so it is found relative to the process's
        /// working directory. A failure is only logged.
        /// </summary>
        private void executeScriptPostTeletran(object sender, EventArgs e)
        {
            try
            {
                Process.Start("ScriptPostTeletran.exe");
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.Error(ex);
            }
        }

        private void cbLancePostTeletrans_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Passes a web address to the shell, which opens it with the default handler.
        /// </summary>
        private void labelVideoDemo_Click(object sender, EventArgs e)
        {
            Process.Start(@"http://deploiement.example/lanteno/ScriptPostTeletran/");
        }

        /// <summary>
        /// Lets the user browse for a supplier invoice folder and appends a row to the table. The
        /// row holds the folder name, full path, file count and the default pattern *.*. The same
        /// folder can be added more than once; nothing checks for duplicates.
        /// </summary>
        private void SelectFacFournFolderToAdd(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {

                    // The folder is checked again even after a successful browse, so a path that
                    // no longer exists is refused before files are counted.
                    if (!Directory.Exists(fbd.SelectedPath))
                    {
                        MessageBox.Show("Le chemin indiqué n'est pas valide", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    // Counts only files directly in the folder, not in subfolders.
                    string[] files = Directory.GetFiles(fbd.SelectedPath);

                    // The row values must follow the table's column order. Path.GetFileName of a
                    // drive root such as C:\ returns an empty name.
                    tableFacFournFolders.Rows.Add(new object[] {Path.GetFileName(fbd.SelectedPath),
                            fbd.SelectedPath, files.Length, @"*.*" });

                    // The table is re-bound and the grid refreshed so the new row appears at once.
                    dataGridView_FacFourn_Folders.DataSource = tableFacFournFolders;
                    dataGridView_FacFourn_Folders.Refresh();
                }
            }
        }

        /// <summary>
        /// Same as SelectFacFournFolderToAdd but takes the path typed in the text box. An empty box
        /// and a path that does not exist are each refused with a message before anything is added.
        /// </summary>
        private void AddFacFournFolder(object sender, EventArgs e)
        {
            string folderPath = tb_FacFourn_FolderPath.Text;

            if (folderPath.Length == 0)
            {
                MessageBox.Show("Veuillez sélectionner un répertoire", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (!Directory.Exists(folderPath))
            {
                MessageBox.Show("Le chemin indiqué n'est pas valide", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            string[] files = Directory.GetFiles(folderPath);

            tableFacFournFolders.Rows.Add(new object[] {Path.GetFileName(folderPath),
                            folderPath, files.Length, @"*.*" });

            dataGridView_FacFourn_Folders.DataSource = tableFacFournFolders;
            dataGridView_FacFourn_Folders.Refresh();

            // After a successful add, the box is reset to its grey placeholder text.
            tb_FacFourn_FolderPath.ForeColor = Color.Gray;
            tb_FacFourn_FolderPath.Text = PLACEHOLDER_FOLDER_SELECTION;
        }

        /// <summary>
        /// Column 5 holds the delete button. A row index of -1 is the header, so header clicks are
        /// ignored. Deleting goes through the bound DataRowView, so the change is made in
        /// tableFacFournFolders and the grid follows it.
        /// </summary>
        private void dataGridView_FacFournFolders_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Bouton de suppression de la ligne sélectionnée
            if (e.ColumnIndex == 5 && e.RowIndex >= 0)
            {
                ((System.Data.DataRowView)dataGridView_FacFourn_Folders.Rows[e.RowIndex].DataBoundItem).Delete();
            }
        }

        /// <summary>
        /// Negative indexes mean the header row or row-header column, which get no cursor or
        /// tooltip change.
        /// </summary>
        private void dataGridView_FacFournFolders_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex < 0 || e.RowIndex < 0)
                return;

            DataGridView gridView = sender as DataGridView;

            // Bouton Action
            if (e.ColumnIndex == 0 || e.ColumnIndex == 5)
            {
                gridView.Cursor = Cursors.Hand;
                gridView.ShowCellToolTips = true;
                gridView.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = e.ColumnIndex==5 ? "Supprimer le répertoire" : "Visualiser le contenu du répertoire";
            }
            else
            {
                gridView.Cursor = Cursors.Arrow;
                gridView.ShowCellToolTips = false;
            }        
        }

        /// <summary>
        /// Columns are matched by name without regard to case. When a check fails, setting e.Cancel
        /// keeps the user in the cell until the value is fixed or the edit is undone.
        /// </summary>
        private void dataGridView_FacFournFolders_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            string columnName = this.dataGridView_FacFourn_Folders.Columns[e.ColumnIndex].Name;
            string errorMsg = "";

            // Verif du chemin du repertoire
            if (columnName.ToUpper().Equals("PATH"))
            {
                // The path column must name a folder that exists now; the check is done again on
                // each edit.
                if (!Directory.Exists(e.FormattedValue.ToString()))
                {
                    errorMsg = "Le répertoire indiqué (" + e.FormattedValue?.ToString() + ") n'est pas valide.";
                    this.dataGridView_FacFourn_Folders.Rows[e.RowIndex].ErrorText = errorMsg;
                    MessageBox.Show(errorMsg, "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    e.Cancel = true;
                }
            }
            else if (columnName.ToUpper().Equals("PATTERN"))
            {
                // An empty pattern is accepted. Any other value must match regexFilePattern.
                if(!string.IsNullOrEmpty(e.FormattedValue.ToString()) && !this.regexFilePattern.IsMatch(e.FormattedValue.ToString()))
                {
                    errorMsg = "Le modèle de fichier indiqué (" + e.FormattedValue.ToString() + ") n'est pas valide.";
                    this.dataGridView_FacFourn_Folders.Rows[e.RowIndex].ErrorText = errorMsg;
                    MessageBox.Show(errorMsg, "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    e.Cancel = true;
                }            
            }



        }

        /// <summary>
        /// Builds the customer invoice task's parameters from this tab's time picker and day check
        /// boxes, then validates and installs them. The labels are updated only when installation
        /// succeeds.
        /// </summary>
        private void buttonInstallTaskFacClient_Click(object sender, EventArgs e)
        {
            string typeAction = "FACCLIENT";

            // Without a pairing (empty UrlServerSeo) nothing is installed.
            if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
            {
                MessageBox.Show("Avant de créer une tâche planifiée, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            LanteNoLogger.MyLogger.Info("Executing task scheduler installer (" + typeAction + ")...");

            // Recuperation de la periodicité
            string value = comboBoxPeriodicite.SelectedItem.ToString().ToUpper();

            // Recuperation des parametres de la tache
            string heure = dtPicker_Tache_FacClient.Text;

            // Days are appended from Monday to Sunday, so each position matches the index that
            // InstallationTachePlanifiee checks for that day.
            string jours = "";
            jours += (cbLundi_FacClient.Checked ? "1" : "0");
            jours += (cbMardi_FacClient.Checked ? "1" : "0");
            jours += (cbMercredi_FacClient.Checked ? "1" : "0");
            jours += (cbJeudi_FacClient.Checked ? "1" : "0");
            jours += (cbVendredi_FacClient.Checked ? "1" : "0");
            jours += (cbSamedi_FacClient.Checked ? "1" : "0");
            jours += (cbDimanche_FacClient.Checked ? "1" : "0");

            LanteNoLogger.MyLogger.Info("HEURE (RETOUR): " + heure);
            LanteNoLogger.MyLogger.Info("JOURS : " + jours + " (Lundi, Mardi...)");


            // An interval of 0 is passed; VerifyParametres turns it into 5, and this task type
            // does not use it.
            ParametersTaskInstaller parametres = new ParametersTaskInstaller(typeAction, jours, heure, 0);

            if (VerifyParametres(parametres))
            {
                if(InstallationTachePlanifiee(parametres))
                {
                    // affichage de la date de creation (modification) de la tache
                    this.btnShowTask_FacClient.Visible = true;
                    this.lblCreation_Tache_FacClient.Visible = true;
                    // The shown registration time is this machine's current time, not a value read
                    // back from Task Scheduler.
                    this.lblCreation_Tache_FacClient.Text = "Tâche enregistrée le : " + DateTime.Now.ToString();
                    this.lblLastRun_Tache_FacClient.Visible = true;
                    this.lblLastRun_Tache_FacClient.Text = "Dernière exécution : -";
                }                
            }
            else
            {
                MessageBox.Show("Veuillez vérifier vos paramètres", "Paramètres invalides", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Same flow as the customer invoice button, using the supplier invoice tab's controls and
        /// the FACFOURN type.
        /// </summary>
        private void buttonInstallTaskFacFourn_Click(object sender, EventArgs e)
        {
            string typeAction = "FACFOURN";

            if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
            {
                MessageBox.Show("Avant de créer une tâche planifiée, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            LanteNoLogger.MyLogger.Info("Executing task scheduler installer (" + typeAction + ")...");

            // Recuperation de la periodicité
            string value = comboBoxPeriodicite.SelectedItem.ToString().ToUpper();

            // Recuperation des parametres de la tache
            string heure = dtPicker_Tache_FacFourn.Text;

            // Monday first, matching the day order expected by InstallationTachePlanifiee.
            string jours = "";
            jours += (cbLundi_FacFourn.Checked ? "1" : "0");
            jours += (cbMardi_FacFourn.Checked ? "1" : "0");
            jours += (cbMercredi_FacFourn.Checked ? "1" : "0");
            jours += (cbJeudi_FacFourn.Checked ? "1" : "0");
            jours += (cbVendredi_FacFourn.Checked ? "1" : "0");
            jours += (cbSamedi_FacFourn.Checked ? "1" : "0");
            jours += (cbDimanche_FacFourn.Checked ? "1" : "0");

            LanteNoLogger.MyLogger.Info("HEURE (RETOUR): " + heure);
            LanteNoLogger.MyLogger.Info("JOURS : " + jours + " (Lundi, Mardi...)");


            // Interval 0 becomes 5 in VerifyParametres and does not affect this task type.
            ParametersTaskInstaller parametres = new ParametersTaskInstaller(typeAction, jours, heure, 0);

            if (VerifyParametres(parametres))
            {
                if (InstallationTachePlanifiee(parametres))
                {
                    // affichage de la date de creation (modification) de la tache
                    this.btnShowTask_FacFourn.Visible = true;
                    this.lblCreation_Tache_FacFourn.Visible = true;
                    this.lblCreation_Tache_FacFourn.Text = "Tâche enregistrée le : " + DateTime.Now.ToString();
                    this.lblLastRun_Tache_FacFourn.Visible = true;
                    this.lblLastRun_Tache_FacFourn.Text = "Dernière exécution : -";
                }
            }
            else
            {
                MessageBox.Show("Veuillez vérifier vos paramètres", "Paramètres invalides", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Opens the settings.config in use with the program registered for it. A missing file is
        /// raised as an exception so that it reaches the same catch as a launch failure, which logs
        /// it and shows it.
        /// </summary>
        private void buttonOuvrirConfigFile_Click(object sender, EventArgs e)
        {
            try
            {
                string _pathConfigFileUtilised = string.Empty;
                if (rbFichierConf_Public.Checked) _pathConfigFileUtilised = @"C:\Users\Public\LanteNo\settings.config";
                else _pathConfigFileUtilised = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo", "settings.config");

                if (!System.IO.File.Exists(_pathConfigFileUtilised))
                {
                    throw new Exception("Le chemin de fichier de configuration " + _pathConfigFileUtilised + " n'existe pas");
                }
                Process.Start(_pathConfigFileUtilised);
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.Error(ex);
                MessageBox.Show("Une erreur s'est produite : " + ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Switches which settings.config is used, records that choice through GlobalSettings, and
        /// then updates the displayed path. Any exception, including one from the copy, is shown in
        /// a message box.
        /// </summary>
        private void rbFichierConf_Public_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (rbFichierConf_Public.Checked)
                {
                    string _originalConfigPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo", "settings.config");
                    string _newConfigPath =  @"C:\Users\Public\LanteNo\settings.config";
                    // When moving to the public folder, the local file is copied only if the
                    // public one does not exist yet, so an existing public file is never
                    // overwritten. If neither file exists, nothing is copied.
                    if (File.Exists(_originalConfigPath) && !File.Exists(_newConfigPath) )
                    {
                        File.Copy(_originalConfigPath, _newConfigPath);                       
                    }
                    GlobalSettings.IsFichierConfigDansUserPublic = true;
                    GlobalSettings.CONFIG_FILE = _newConfigPath;
                }
                else
                {
                    GlobalSettings.IsFichierConfigDansUserPublic = false;
                    GlobalSettings.CONFIG_FILE = Path.Combine(GlobalSettings.LOCAL_DATA, "settings.config");
                }

                string errorMsg = string.Empty;
                // The choice is saved through SaveFichierIni. An error reported through errorMsg
                // is shown, but SaveSettings and the path update still run.
                GlobalSettings.SaveFichierIni(ref errorMsg, this.rbFichierConf_Public.Checked);
                if (!string.IsNullOrEmpty(errorMsg))
                {
                    MessageBox.Show("Une erreur s'est produite : " + errorMsg, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                SaveSettings();

                string pathConfigFileUtilised = string.Empty;
                // This rebuilds the displayed path from the radio button, the same way the tab
                // handler does.
                if (rbFichierConf_Public.Checked) pathConfigFileUtilised = @"C:\Users\Public\LanteNo\settings.config";
                else pathConfigFileUtilised = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LanteNo", "settings.config");
                txtCheminConfigFile.Text = pathConfigFileUtilised;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Une erreur s'est produite : " + ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Reads the ini file first so the radio button reflects the saved choice, and logs any
        /// messages the read returned.
        /// </summary>
        private void WindowParametrage_Load(object sender, EventArgs e)
        {
            try
            {
                string errorLog = string.Empty;
                string successLog = string.Empty;

                GlobalSettings.ReadLanteNoIniFile(ref successLog, ref errorLog);
                if(!string.IsNullOrEmpty(errorLog))
                {
                    LanteNoLogger.MyLogger.Error(errorLog);
                }
                if (!string.IsNullOrEmpty(successLog))
                {
                    LanteNoLogger.MyLogger.Info(successLog);
                }

                this.rbFichierConf_Public.Checked = GlobalSettings.IsFichierConfigDansUserPublic;
                // The handler is called directly because setting Checked to the value it already
                // has raises no CheckedChanged event. If the value did change, the handler runs
                // twice; the copy step is skipped the second time because the public file then
                // exists. The handler does not use its arguments, so nulls are acceptable.
                rbFichierConf_Public_CheckedChanged(null, null);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Une erreur s'est produite : " + ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Customer invoice version of SelectFacFournFolderToAdd. It adds a row with the folder
        /// name, full path, count of top-level files and pattern *.* to tableFacClientFolders.
        /// </summary>
        private void SelectFacClientFolderToAdd(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {

                    if (!Directory.Exists(fbd.SelectedPath))
                    {
                        MessageBox.Show("Le chemin indiqué n'est pas valide", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    string[] files = Directory.GetFiles(fbd.SelectedPath);

                    tableFacClientFolders.Rows.Add(new object[] {Path.GetFileName(fbd.SelectedPath),
                            fbd.SelectedPath, files.Length, @"*.*" });

                    dataGridView_FacClient_Folders.DataSource = tableFacClientFolders;
                    dataGridView_FacClient_Folders.Refresh();
                }
            }
        }

        /// <summary>
        /// Customer invoice version of AddFacFournFolder. It takes the typed path, refuses an empty
        /// or missing folder, and resets the box to its placeholder after adding.
        /// </summary>
        private void AddFacClientFolder(object sender, EventArgs e)
        {
            string folderPath = tb_FacClient_FolderPath.Text;

            if (folderPath.Length == 0)
            {
                MessageBox.Show("Veuillez sélectionner un répertoire", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (!Directory.Exists(folderPath))
            {
                MessageBox.Show("Le chemin indiqué n'est pas valide", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            string[] files = Directory.GetFiles(folderPath);

            tableFacClientFolders.Rows.Add(new object[] {Path.GetFileName(folderPath),
                            folderPath, files.Length, @"*.*" });

            dataGridView_FacClient_Folders.DataSource = tableFacClientFolders;
            dataGridView_FacClient_Folders.Refresh();

            tb_FacClient_FolderPath.ForeColor = Color.Gray;
            tb_FacClient_FolderPath.Text = PLACEHOLDER_FOLDER_SELECTION;
        }

        /// <summary>
        /// Puts the chosen destination folder into the text box. Cancelling or an empty selection
        /// leaves the existing text unchanged.
        /// </summary>
        private void buttonSelection_FacClient_Deplacement_Click(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    tb_FacClient_DeplacePath.Text = fbd.SelectedPath;
                }
            }
        }

        /// <summary>
        /// The destination box and its browse button are always enabled or disabled together by
        /// this pair of handlers.
        /// </summary>
        private void enable_FacClient_Deplacement(object sender, EventArgs e)
        {
            this.tb_FacClient_DeplacePath.Enabled = true;
            this.btn_FacClient_ParcourirDeplace.Enabled = true;
        }

        private void disable_FacClient_Deplacement(object sender, EventArgs e)
        {
            this.tb_FacClient_DeplacePath.Enabled = false;
            this.btn_FacClient_ParcourirDeplace.Enabled = false;
        }

        /// <summary>
        /// Disposes the designer's component container when called from Dispose, then lets the base
        /// Form release the window and controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }


}
