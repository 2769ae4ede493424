/*
 * Loads the saved global settings into the controls of this settings window. It fills in the
 * pairing details, the post-script options, gray placeholder texts and the tab titles, and builds
 * one grid per folder list: outgoing files, supplier invoices and client invoices. It then
 * restores the post-upload action chosen for each flow. Next it walks the Windows Task Scheduler
 * for tasks whose names contain fixed markers and shows each one's registration date, last run,
 * start time and weekdays. The grid helpers bind a fresh DataTable to each DataGridView and attach
 * one shared CellEndEdit handler that clears the row's error text.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.Eventing.Reader;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net.Sockets;
using System.Net.WebSockets;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Win32.TaskScheduler;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using LanteNoDll;
using LanteNoDll.Models;

namespace LanteNo
{
    public partial class WindowParametrage : Form
    {
        /// <summary>
        /// Every step below depends on the controls that InitializeComponent creates, so that call
        /// must stay first. Settings are only copied into controls when they hold a value;
        /// otherwise the designer's defaults stay visible.
        /// </summary>
        public WindowParametrage()
        {
            InitializeComponent();

            // An empty or null pairing URL leaves the label with its designer text instead of
            // blanking it.
            if (!string.IsNullOrEmpty(LanteNoDll.GlobalSettings.UrlServerSeo))
            {
                labelAppaiarageUrl.Text = LanteNoDll.GlobalSettings.UrlServerSeo;
            }

            if (!string.IsNullOrEmpty(LanteNoDll.GlobalSettings.EmailUserSeo))
            {
                labelAppaiarageMail.Text = LanteNoDll.GlobalSettings.EmailUserSeo;
            }

            if (!string.IsNullOrEmpty(LanteNoDll.GlobalSettings.DateCreationAppairage))
            {
                labelAppaiarageDateCreation.Text = LanteNoDll.GlobalSettings.DateCreationAppairage;
            }

            // The checkbox is only ever set to true here; when the setting is false the designer's
            // initial state is kept.
            if (LanteNoDll.GlobalSettings.LancerScriptPostTeletran)
            {
                cbLancePostTeletrans.Checked = LanteNoDll.GlobalSettings.LancerScriptPostTeletran;
            }

            // A stored script path turns on the execute checkbox and enables both the path box and
            // the browse button. With no path, both controls are disabled but the checkbox is left
            // as designed.
            if (!string.IsNullOrEmpty(LanteNoDll.GlobalSettings.PathScriptApresRecuperation))
            {
                textBoxScriptPath.Text = LanteNoDll.GlobalSettings.PathScriptApresRecuperation;
                checkBoxScrpitToExecute.Checked = true;
                textBoxScriptPath.Enabled = true;
                buttonSelectScript.Enabled = true;
            }
            else
            {
                textBoxScriptPath.Enabled = false;
                buttonSelectScript.Enabled = false;
            }

            // Gray text serves as a visual placeholder; the same placeholder string goes into all
            // three folder boxes, and a separate one goes into the extension box.
            textBoxFolderToAdd.ForeColor = Color.Gray;
            textBoxFolderToAdd.Text = PLACEHOLDER_FOLDER_SELECTION;
            textBoxDossierRetour.ForeColor = Color.Gray;
            textBoxDossierRetour.Text = PLACEHOLDER_FOLDER_SELECTION;
            tb_FacFourn_FolderPath.ForeColor = Color.Gray;
            tb_FacFourn_FolderPath.Text = PLACEHOLDER_FOLDER_SELECTION;
            textBoxExtToAdd.ForeColor = Color.Gray;
            textBoxExtToAdd.Text = PLACEHOLDER_EXT_SELECTION;

            // These lists start empty on every opening and are separate objects from the
            // GlobalSettings lists shown in the grids below.
            folders = new List<InfoFolder>();
            foldersRetour = new List<InfoFolderRetour>();
            facfournFolders = new List<InfoFolder>();
            facclientFolders = new List<InfoFolder>();

            // Titles are assigned by position, so the designer's tab order must match these six
            // labels and at least six pages must exist before any are removed.
            tabControlParametrage.TabPages[0].Text = "Fichiers sens aller";
            tabControlParametrage.TabPages[1].Text = "Options avancées";
            tabControlParametrage.TabPages[2].Text = "Fichiers sens retour";
            tabControlParametrage.TabPages[3].Text = "Détails appairage";
            tabControlParametrage.TabPages[4].Text = "Tâches planifiées";
            tabControlParametrage.TabPages[5].Text = "Facture";

            // Définir "quotidiennement" par défaut
            comboBoxPeriodicite.SelectedIndex = 1;
            // Index 4 is removed before index 3 so that the second removal still hits the original
            // fourth page; removing 3 first would shift the scheduled-tasks page down and remove
            // the invoice page instead. Afterwards the invoice tab sits at index 3.
            if (!GlobalSettings.showServiceInstaller)
            {
                tabControlParametrage.TabPages.RemoveAt(4);
                tabControlParametrage.TabPages.RemoveAt(3);
            }

            // LES EXTENSIONS SERONT EXCLUES
            string toolTipExtText = "Les fichiers possédant les extensions définies seront exclus de l'analyse." + Environment.NewLine + "Les fichiers .bak, .exe, .zip, .dll, .7z sont déjà exclus.";
            // This tooltip is attached only to the move radio button further down.
            string tooltipBakText = "Les fichiers seront horodatés, renommés en .bak et ensuite deplacés dans le répertoire choisi.";

            // The label and both tooltips state the same five default exclusions in two phrasings.
            labelExtensionsToExclude.Text = "Les fichiers .bak, .exe, .zip, .dll, .7z seront exclus par défaut.";
            toolTipExtension.SetToolTip(pictureBoxExtension, toolTipExtText);
            toolTipExtension.SetToolTip(checkBoxExtension, toolTipExtText);

            toolTipRenommageEtDeplacement.SetToolTip(radioButtonDeplacer, tooltipBakText);

            // Définir le .txt par défaut
            comboBoxTypeFichierRetour.SelectedIndex = 1;

            // Each call below creates a new DataTable and stores it through ref in the field
            // passed in. The tables are distinct, so edits in one grid never show up in another.
            InitializeGridViewFoldersRetour();
            InitializeGridViewFolders(dataGridViewFolder, ref tableFoldersAller, GlobalSettings.folders);
            InitializeGridViewFolders(dataGridView_FacFourn_Folders, ref tableFacFournFolders, GlobalSettings.foldersFacFourn);
            InitializeGridViewFolders(dataGridView_FacClient_Folders, ref tableFacClientFolders, GlobalSettings.foldersFacClient);
            InitializeGridViewsOptionsAvancees();

            // Suppression après sens aller
            if (!string.IsNullOrEmpty(GlobalSettings.folderAfterUpload))
            {
                radioButtonDeplacer.Checked = true;
                buttonSelectionDeplacement.Enabled = true;
                textboxDossierDeplacement.Enabled = true;
                textboxDossierDeplacement.Text = GlobalSettings.folderAfterUpload;
            }

            // actionAfterUpload must not be null here. Instance Equals is called on it outside any
            // try, so a null value would throw and stop the constructor. Values other than the two
            // literals leave the radio buttons as they are.
            if (GlobalSettings.actionAfterUpload.Equals("DATEBAK"))
            {
                radioButtonDateBak.Checked = true;
            }
            else if (GlobalSettings.actionAfterUpload.Equals("DELETE"))
            {
                radioButtonSuppression.Checked = true;
            }

            // Suppression après sens aller pour factures fournisseur
            if (!string.IsNullOrEmpty(GlobalSettings.folderAfterUploadFacFourn))
            {
                rBtn_FacFourn_TraiteeDate_Deplace.Checked = true;
                btn_FacFourn_ParcourirDeplace.Enabled = true;
                tb_FacFourn_DeplacePath.Enabled = true;
                tb_FacFourn_DeplacePath.Text = GlobalSettings.folderAfterUploadFacFourn;
            }

            // The supplier-invoice flow uses DIRDONE rather than DATEBAK, alongside DELETE, as its
            // stored action keys.
            if (GlobalSettings.actionAfterUploadFacFourn.Equals("DIRDONE"))
            {
                rBtn_FacFourn_DirDone.Checked = true;
            }
            else if (GlobalSettings.actionAfterUploadFacFourn.Equals("DELETE"))
            {
                rBtn_FacFourn_Suppression.Checked = true;
            }

            // Suppression après sens aller pour factures client
            if (!string.IsNullOrEmpty(GlobalSettings.folderAfterUploadFacClient))
            {
                rBtn_FacClient_TraiteeDate_Deplace.Checked = true;
                btn_FacClient_ParcourirDeplace.Enabled = true;
                tb_FacClient_DeplacePath.Enabled = true;
                tb_FacClient_DeplacePath.Text = GlobalSettings.folderAfterUploadFacClient;
            }

            if (GlobalSettings.actionAfterUploadFacClient.Equals("DIRDONE"))
            {
                rBtn_FacClient_DirDone.Checked = true;
            }
            else if (GlobalSettings.actionAfterUploadFacClient.Equals("DELETE"))
            {
                rBtn_FacClient_Suppression.Checked = true;
            }

            // Any failure while reading the Task Scheduler is caught and logged, so the window
            // still opens with the task controls hidden.
            try
            {
                // 🔒 Masquer tout avant recherche
                showTaskAller.Visible = false;
                showTaskRetour.Visible = false;
                btnShowTask_FacFourn.Visible = false;
                infoLastRunTaskAller.Visible = false;
                infoLastRunTaskRetour.Visible = false;
                lblLastRun_Tache_FacFourn.Visible = false;
                labelCreationTaskAller.Visible = false;
                labelCreationTaskRetour.Visible = false;
                lblCreation_Tache_FacFourn.Visible = false;

                // TaskService connects to the local scheduler and is disposed by the using block.
                // AllTasks enumerates tasks from every scheduler folder, not only the root.
                using (TaskService ts = new TaskService())
                {
                    foreach (Microsoft.Win32.TaskScheduler.Task task in ts.AllTasks)
                    {
                        // Matching uses Contains, so any task whose name includes a marker
                        // matches. The else-if chain gives the first matching marker priority. If
                        // two tasks share a marker, the later one overwrites the displayed
                        // details.
                        string taskName = task.Name;

                        // ✅ TÂCHE RETOUR
                        if (taskName.Contains("LanteNoTaskSensRetour"))
                        {
                            // The weekday boxes are cleared first so that only days found in this
                            // task's weekly triggers end up checked.
                            cbLundi.Checked = false;
                            cbMardi.Checked = false;
                            cbMercredi.Checked = false;
                            cbJeudi.Checked = false;
                            cbVendredi.Checked = false;
                            cbSamedi.Checked = false;
                            cbDimanche.Checked = false;

                            isTaskSensRetourExist = true;
                            showTaskRetour.Visible = true;
                            labelCreationTaskRetour.Visible = true;
                            // The registration date is formatted with the current culture by
                            // ToString.
                            labelCreationTaskRetour.Text = "Tâche enregistrée le : " + task.Definition.RegistrationInfo.Date.ToString();
                            lastRunTaskRetour = task.LastRunTime;
                            infoLastRunTaskRetour.Visible = true;

                            // A last-run time at or before the fixed cutoff is treated as "never
                            // run" and shown as a dash. For example, the initial field value is
                            // below the cutoff, so it would display as a dash.
                            if (lastRunTaskRetour > new DateTime(2000, 1, 1))
                            {
                                infoLastRunTaskRetour.Text = "Dernière exécution : " + lastRunTaskRetour.ToString();
                            }
                            else
                            {
                                infoLastRunTaskRetour.Text = "Dernière exécution : -";
                            }

                            // The time picker is set from every trigger, whatever its type, so
                            // with several triggers the last one's start time wins. Weekday checks
                            // only ever turn on, so days from several weekly triggers add up.
                            foreach (Microsoft.Win32.TaskScheduler.Trigger trigger in task.Definition.Triggers)
                            {
                                timePickerTache.Value = trigger.StartBoundary;
                                if (trigger.TriggerType == TaskTriggerType.Weekly)
                                {
                                    WeeklyTrigger weeklyTrigger = (WeeklyTrigger)trigger;
                                    // HasFlag(AllDays) is true only when all seven day bits are
                                    // set. Any partial set falls through to the day-by-day checks.
                                    if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.AllDays))
                                    {
                                        cbLundi.Checked = true;
                                        cbMardi.Checked = true;
                                        cbMercredi.Checked = true;
                                        cbJeudi.Checked = true;
                                        cbVendredi.Checked = true;
                                        cbSamedi.Checked = true;
                                        cbDimanche.Checked = true;
                                    }
                                    else
                                    {
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Monday)) cbLundi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Tuesday)) cbMardi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Wednesday)) cbMercredi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Thursday)) cbJeudi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Friday)) cbVendredi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Saturday)) cbSamedi.Checked = true;
                                        if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Sunday)) cbDimanche.Checked = true;
                                    }
                                }
                            }
                        }
                        // ✅ TÂCHE ALLER
                        else if (taskName.Contains("LanteNoTaskSensAller"))
                        {
                            // The outgoing task fills the same kind of display as the return task,
                            // but it uses its own picker and checkboxes.
                            lastRunTaskAller = task.LastRunTime;
                            isTaskSensAllerExist = true;
                            showTaskAller.Visible = true;
                            labelCreationTaskAller.Visible = true;
                            labelCreationTaskAller.Text = "Tâche enregistrée le : " + task.Definition.RegistrationInfo.Date.ToString();
                            infoLastRunTaskAller.Visible = true;

                            if (lastRunTaskAller > new DateTime(2000, 1, 1))
                            {
                                infoLastRunTaskAller.Text = "Dernière exécution : " + lastRunTaskAller.ToString();
                            }
                            else
                            {
                                infoLastRunTaskAller.Text = "Dernière exécution : - ";
                            }

                            // These are cleared after the labels are set but before the triggers
                            // are read, so stale days from the designer never remain.
                            cbLundiAller.Checked = false;
                            cbMardiAller.Checked = false;
                            cbMercrediAller.Checked = false;
                            cbJeudiAller.Checked = false;
                            cbVendrediAller.Checked = false;
                            cbSamediAller.Checked = false;
                            cbDimancheAller.Checked = false;

                            foreach (Microsoft.Win32.TaskScheduler.Trigger trigger in task.Definition.Triggers)
                            {
                                // The switch on true with when guards behaves like an if-else
                                // chain on the trigger type. Only weekly triggers update the
                                // picker and the days for this task, unlike the return task, which
                                // takes the start time from any trigger.
                                switch (true)
                                {
                                    case bool _ when trigger.TriggerType == TaskTriggerType.Daily:
                                        int minuteTrig = trigger.Repetition.Interval.Minutes;
                                        break;
                                    case bool _ when trigger.TriggerType == TaskTriggerType.Weekly:
                                        timePickerAller.Value = trigger.StartBoundary;
                                        WeeklyTrigger weeklyTriggerAller = (WeeklyTrigger)trigger;
                                        // For example, a weekly trigger with Monday and Friday
                                        // checks only those two boxes. A trigger with every day
                                        // set checks all seven.
                                        if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.AllDays))
                                        {
                                            cbLundiAller.Checked = true;
                                            cbMardiAller.Checked = true;
                                            cbMercrediAller.Checked = true;
                                            cbJeudiAller.Checked = true;
                                            cbVendrediAller.Checked = true;
                                            cbSamediAller.Checked = true;
                                            cbDimancheAller.Checked = true;
                                        }
                                        else
                                        {
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Monday)) cbLundiAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Tuesday)) cbMardiAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Wednesday)) cbMercrediAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Thursday)) cbJeudiAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Friday)) cbVendrediAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Saturday)) cbSamediAller.Checked = true;
                                            if (weeklyTriggerAller.DaysOfWeek.HasFlag(DaysOfTheWeek.Sunday)) cbDimancheAller.Checked = true;
                                        }
                                        break;
                                }
                            }
                        }
                        // ✅ TÂCHE INTEGRATION FACTURE FOURNISSEUR
                        else if (taskName.Contains("LanteNoTaskFactureFournisseur"))
                        {
                            // The supplier-invoice task reads LastRunTime directly instead of
                            // storing it in a field.
                            isTaskFactureFournisseurExist = true;
                            btnShowTask_FacFourn.Visible = true;
                            lblCreation_Tache_FacFourn.Visible = true;
                            // string.Format with {0} gives the same culture-dependent date text as
                            // ToString does in the branches above.
                            lblCreation_Tache_FacFourn.Text = string.Format("Tâche enregistrée le : {0}", task.Definition.RegistrationInfo.Date);
                            lblLastRun_Tache_FacFourn.Visible = true;

                            if (task.LastRunTime > new DateTime(2000, 1, 1))
                            {
                                lblLastRun_Tache_FacFourn.Text = string.Format("Dernière exécution : {0}", task.LastRunTime);
                            }
                            else
                            {
                                lblLastRun_Tache_FacFourn.Text = "Dernière exécution : -";
                            }

                            foreach (Trigger trigger in task.Definition.Triggers)
                            {
                                dtPicker_Tache_FacFourn.Value = trigger.StartBoundary;
                                if (trigger.TriggerType == TaskTriggerType.Weekly)
                                {
                                    WeeklyTrigger weeklyTrigger = (WeeklyTrigger)trigger;
                                    if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.AllDays))
                                    {
                                        cbLundi_FacFourn.Checked = true;
                                        cbMardi_FacFourn.Checked = true;
                                        cbMercredi_FacFourn.Checked = true;
                                        cbJeudi_FacFourn.Checked = true;
                                        cbVendredi_FacFourn.Checked = true;
                                        cbSamedi_FacFourn.Checked = true;
                                        cbDimanche_FacFourn.Checked = true;
                                    }
                                    else
                                    {
                                        // Each box is assigned directly rather than only set to
                                        // true, so no prior reset is needed. With several weekly
                                        // triggers, though, the last one alone decides the days.
                                        cbLundi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Monday);
                                        cbMardi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Tuesday);
                                        cbMercredi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Wednesday);

                                        cbJeudi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Thursday);

                                        cbVendredi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Friday);

                                        cbSamedi_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Saturday);
                                        cbDimanche_FacFourn.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Sunday);
                                    }
                                }
                            }
                        }
                        // ✅ TÂCHE INTEGRATION FACTURE CLIENT

                        else if (taskName.Contains("LanteNoTaskFactureClient"))
                        {
                            // The client-invoice task mirrors the supplier-invoice handling with
                            // its own set of controls.
                            isTaskFactureClientExist = true;
                            btnShowTask_FacClient.Visible = true;
                            lblCreation_Tache_FacClient.Visible = true;
                            lblCreation_Tache_FacClient.Text = string.Format("Tâche enregistrée le : {0}", task.Definition.RegistrationInfo.Date);
                            lblLastRun_Tache_FacClient.Visible = true;

                            if (task.LastRunTime > new DateTime(2000, 1, 1))
                            {
                                lblLastRun_Tache_FacClient.Text = string.Format("Dernière exécution : {0}", task.LastRunTime);
                            }
                            else
                            {
                                lblLastRun_Tache_FacClient.Text = "Dernière exécution : -";
                            }

                            foreach (Trigger trigger in task.Definition.Triggers)
                            {
                                dtPicker_Tache_FacClient.Value = trigger.StartBoundary;
                                if (trigger.TriggerType == TaskTriggerType.Weekly)
                                {
                                    WeeklyTrigger weeklyTrigger = (WeeklyTrigger)trigger;
                                    if (weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.AllDays))
                                    {
                                        cbLundi_FacClient.Checked = true;
                                        cbMardi_FacClient.Checked = true;
                                        cbMercredi_FacClient.Checked = true;
                                        cbJeudi_FacClient.Checked = true;
                                        cbVendredi_FacClient.Checked = true;
                                        cbSamedi_FacClient.Checked = true;
                                        cbDimanche_FacClient.Checked = true;
                                    }
                                    else
                                    {
                                        // As for supplier invoices, direct assignment means the
                                        // last weekly trigger alone determines which boxes are
                                        // checked.
                                        cbLundi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Monday);
                                        cbMardi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Tuesday);
                                        cbMercredi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Wednesday);

                                        cbJeudi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Thursday);

                                        cbVendredi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Friday);

                                        cbSamedi_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Saturday);
                                        cbDimanche_FacClient.Checked = weeklyTrigger.DaysOfWeek.HasFlag(DaysOfTheWeek.Sunday);
                                    }
                                }
                            }
                        }

                        // The four flags are only ever set to true inside this loop. Once all four
                        // kinds have been seen, the enumeration stops early; otherwise every task
                        // in the scheduler is visited.
                        if (isTaskSensAllerExist && isTaskSensRetourExist && isTaskFactureFournisseurExist && isTaskFactureClientExist)

                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // The context message and the exception are written as two separate error entries.
                LanteNoLogger.MyLogger.Error("Impossible de chercher les tâches planifiées");
                LanteNoLogger.MyLogger.Error(ex);
            }
        }

        /// <summary>
        /// Starts below the cutoff that the constructor's last-run checks use, so a task with no
        /// recorded run shows a dash.
        /// </summary>
        private DateTime lastRunTaskRetour = new DateTime(1999, 1, 1);
        private DateTime lastRunTaskAller = new DateTime(1999, 1, 1);
        /// <summary>
        /// Matches a dot followed by one to nine letters or digits. For example, ".pdf" passes,
        /// while "pdf", ".tar.gz" and ".abcdefghij" (ten characters) do not.
        /// </summary>
        private Regex regexExt = new Regex(@"^\.[a-zA-Z0-9]{1,9}$");
        /// <summary>
        /// Matches an optional name made of hyphens, asterisks, underscores, letters or digits,
        /// then a dot and one to nine asterisks, letters or digits. For example, "*.txt" and
        /// "fac_*.pdf" pass, ".txt" passes because the name part may be empty, and "a b.txt" fails
        /// on the space.
        /// </summary>
        private Regex regexFilePattern = new Regex(@"^([\-*_a-zA-Z0-9])*\.[*a-zA-Z0-9]{1,9}$");
        #region Initializers

        /// <summary>
        /// Fills the excluded-extensions grid from GlobalSettings.skipExtensions and shows its
        /// panel only when the list has entries.
        /// </summary>
        private void InitializeGridViewsOptionsAvancees()
        {
            dataGridViewExtension.RowsDefaultCellStyle.BackColor = Color.White;
            dataGridViewExtension.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245);
            dataGridViewExtension.RowHeadersVisible = false;
            // With NullValue cleared, cells of this column show nothing when their value is null.
            dataGridViewExtension.Columns["Suppression"].DefaultCellStyle.NullValue = null;

            System.Data.DataTable dtExtensions = new System.Data.DataTable();
            dtExtensions.Columns.Add(new DataColumn("Ext", typeof(string)));

            // skipExtensions is enumerated before the null check below, so it must not be null at
            // this point. Extensions are shown in lowercase; for example, ".PDF" appears as
            // ".pdf".
            foreach (string extension in LanteNoDll.GlobalSettings.skipExtensions)
            {
                dtExtensions.Rows.Add(extension.ToLower());
            }
            dataGridViewExtension.DataSource = dtExtensions;

            // The checkbox and panel stay in their designer state when the list is empty.
            if (LanteNoDll.GlobalSettings.skipExtensions != null && LanteNoDll.GlobalSettings.skipExtensions.Count > 0)
            {
                checkBoxExtension.Checked = true;
                panelExtensions.Visible = true;
            }

            // The same handler used by the folder grids clears the row error text after an edit.
            dataGridViewExtension.CellEndEdit += dataGridView_CellEndEdit;
        }



        /// <summary>
        /// Builds the folder grid: an icon column, hidden Name, a filling Path column, Pattern,
        /// hidden NbFiles and a delete icon column. It binds them to a new DataTable returned
        /// through ref. Calling it twice on one grid would add its columns again, because nothing
        /// here removes existing ones.
        /// </summary>
        private void InitializeGridViewFolders(DataGridView dgv, ref System.Data.DataTable dtFolders, List<InfoFolder> alreadySelectedFolders)
        {
            // Initialisation de la datatable
            dtFolders = new System.Data.DataTable();
            // Column names must match the DataPropertyName of the grid columns added below, or
            // those cells will not bind.
            dtFolders.Columns.Add(new DataColumn("Name", typeof(string)));
            dtFolders.Columns.Add(new DataColumn("Path", typeof(string)));
            dtFolders.Columns.Add(new DataColumn("NbFiles", typeof(int)));
            dtFolders.Columns.Add(new DataColumn("Pattern", typeof(string)));

            // The folder and delete image columns have no DataPropertyName, so they stay unbound
            // and always show their fixed image.
            dgv.Columns.Add(new DataGridViewImageColumn { Image = global::LanteNo.Properties.Resources.folder, Name = "Icon", HeaderText = "", AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells, ToolTipText = "Visualiser le contenu du répertoire" });

            // Name is bound but hidden, so it is kept for each row without taking space in the
            // grid.
            dgv.Columns.Add(new DataGridViewColumn
            {
                Name = "Name",
                DataPropertyName = "Name",
                HeaderText = "Répertoire",
                CellTemplate = new DataGridViewTextBoxCell(),
                Visible = false,
            });

            dgv.Columns.Add(new DataGridViewColumn
            {
                Name = "Path",
                DataPropertyName = "Path",
                HeaderText = "Chemin complet du répertoire",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                CellTemplate = new DataGridViewTextBoxCell()
            });

            // Patterns use a monospaced font at the grid's own size so that wildcards line up.
            DataGridViewCellStyle monospaceFontstyle = new DataGridViewCellStyle();
            monospaceFontstyle.Font = new Font("Consolas", dgv.Font.Size, FontStyle.Regular);

            dgv.Columns.Add(new DataGridViewColumn
            {
                Name = "Pattern",
                DataPropertyName = "Pattern",
                HeaderText = "Fichiers",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells,
                Width = 50,
                CellTemplate = new DataGridViewTextBoxCell(),
                DefaultCellStyle = monospaceFontstyle
            });

            // NbFiles is bound and hidden.
            dgv.Columns.Add(new DataGridViewColumn
            {
                Name = "NbFiles",
                DataPropertyName = "NbFiles",
                HeaderText = "Nb.",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells,
                Width = 40,
                CellTemplate = new DataGridViewTextBoxCell(),
                Visible = false
            });

            dgv.Columns.Add(new DataGridViewImageColumn { Image = global::LanteNo.Properties.Resources.delete_20, Name = "IconDelete", HeaderText = "", ToolTipText = "Supprimer le répertoire", AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells });

            // Remplir avec les répertoires déjà selectionnés
            if (alreadySelectedFolders != null && alreadySelectedFolders.Count > 0)
            {
                // Values are added by position in the order Name, Path, NbFiles, Pattern, so this
                // order must follow the column order of the DataTable above.
                foreach (InfoFolder f in alreadySelectedFolders)
                {
                    dtFolders.Rows.Add(f.Name, f.Path, f.NbFiles, f.Pattern);
                }
            }

            // Column generation is turned off before DataSource is set, so binding the table adds
            // no extra columns beside the ones defined above.
            dgv.AutoGenerateColumns = false;
            dgv.ShowCellErrors = true;
            dgv.RowTemplate.Height = 22;
            dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None;
            dgv.RowHeadersVisible = false;
            dgv.AllowUserToDeleteRows = true;
            dgv.RowsDefaultCellStyle.BackColor = Color.White;
            dgv.DataSource = dtFolders;
            dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245);

            // Clears the row that binding may have selected, so the grid opens with nothing
            // highlighted.
            dgv.ClearSelection();
            // One handler serves all the grids; it is attached once per initialization call.
            dgv.CellEndEdit += dataGridView_CellEndEdit;

            // Sizing uses the cell contents and ignores the headers, while Path still fills the
            // remaining width.
            dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader);
        }


        /// <summary>
        /// Clears any error text on the edited row after a cell edit ends. The pattern check on
        /// sender skips events that do not come from a DataGridView; e.RowIndex is assumed to be a
        /// valid row of that grid.
        /// </summary>
        private void dataGridView_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {

            if (sender is DataGridView dataGridView)
            {
                // Réinitialisez le message d'erreur
                dataGridView.Rows[e.RowIndex].ErrorText = string.Empty;
            }
        }
        #endregion
    }
}
