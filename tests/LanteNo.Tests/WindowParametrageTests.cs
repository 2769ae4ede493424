/*
 * Opens the settings window WindowParametrage and drives its private controls and handlers,
 * reached by reflection through Field. The tests check what the window saves, what it reads back
 * from registered tasks, and how it registers a task for the system account. Each test starts with
 * NewFolder, which also points TASKSCHEDULER_STANDIN_DIR at a "tasks" subfolder where registered
 * tasks are kept as XML. AnswerDialogs uses a WinForms timer, which ticks on the UI message loop,
 * so modal dialogs opened during a click are still answered. GlobalSettings fields are static, so
 * a test sets every one it depends on before opening the window.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using LanteNoDll;
using LanteNoDll.Models;
using Microsoft.Win32.TaskScheduler;
using Xunit;

namespace LanteNo.Tests
{
    /// <summary>
    /// LanteNo's settings window (cmd=settings), opened and driven through its own controls and
    /// handlers. Needs a display (xvfb-run).
    /// </summary>
    public class WindowParametrageTests
    {
        private static T Field<T>(WindowParametrage w, string name)
        {
            // GetField returns null for a wrong name, so a misspelt control name shows up as a
            // NullReferenceException here.
            return (T)typeof(WindowParametrage).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(w);
        }

        private static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "lanteno-tests", Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            // The variable is process-wide, so tasks registered afterwards, by the test or by the
            // window, land in this test's tasks folder.
            Environment.SetEnvironmentVariable("TASKSCHEDULER_STANDIN_DIR", Path.Combine(dir, "tasks"));
            return dir;
        }

        // Answers each modal window that opens meanwhile (message boxes, the account window).
        private static Timer AnswerDialogs(Action<Form> answer)
        {
            // Every 300 ms, every open form except the settings window itself gets the answer.
            // Returning the timer lets the caller's using block dispose it, which stops the
            // answers.
            Timer timer = new Timer { Interval = 300 };
            // ToList takes a copy first, because answering can close a form and change OpenForms
            // while it is being enumerated.
            timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().Where(f => !(f is WindowParametrage)).ToList().ForEach(answer);
            timer.Start();
            return timer;
        }

        [Fact]
        public void SaveWritesTheFoldersActionAndExtensionsChosenInTheWindow()
        {
            string dir = NewFolder();
            string kept = Directory.CreateDirectory(Path.Combine(dir, "kept")).FullName;
            string removed = Directory.CreateDirectory(Path.Combine(dir, "removed")).FullName;
            // kept holds one .txt and one .log file, so once .log is skipped exactly one new file
            // should be counted at the end.
            File.WriteAllText(Path.Combine(kept, "new.txt"), "x");
            File.WriteAllText(Path.Combine(kept, "skipped.log"), "x");
            // The per-user settings file, and the working directory that holds the public one (and LanteNo.ini).
            GlobalSettings.LOCAL_DATA = dir;
            Environment.CurrentDirectory = dir;
            string config = GlobalSettings.CONFIG_FILE = Path.Combine(dir, "settings.config");
            GlobalSettings.folders = new List<InfoFolder>();
            GlobalSettings.foldersRetour = new List<InfoFolderRetour>();
            GlobalSettings.foldersFacFourn = new List<InfoFolder>();
            GlobalSettings.foldersFacClient = new List<InfoFolder>();
            GlobalSettings.skipExtensions = new List<string>();
            GlobalSettings.actionAfterUpload = "DATEBAK";
            GlobalSettings.PathScriptApresRecuperation = null;

            using (WindowParametrage w = new WindowParametrage())
            {
                // Show creates the window and its controls, so PerformClick and the grid handler
                // act as they would for a user.
                w.Show();
                foreach (string folder in new[] { kept, removed })
                {
                    Field<TextBox>(w, "textBoxFolderToAdd").Text = folder;
                    // Each click adds a row: kept is row 0 and removed is row 1.
                    Field<Button>(w, "buttonAddFolder").PerformClick();
                }
                // The delete icon (column 5) of the second row.
                typeof(WindowParametrage).GetMethod("dataGridViewFolder_CellClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(w, new object[] { Field<DataGridView>(w, "dataGridViewFolder"), new DataGridViewCellEventArgs(5, 1) });
                // A move folder that does not exist: the message, and the window stays open.
                Field<RadioButton>(w, "radioButtonDeplacer").Checked = true;
                // The move action is chosen with a folder that does not exist, so the save is
                // refused and the message box is closed by the timer.
                Field<TextBox>(w, "textboxDossierDeplacement").Text = Path.Combine(dir, "missing");
                using (AnswerDialogs(f => f.Close()))
                    Field<Button>(w, "buttonEnregistrer").PerformClick();
                Assert.False(w.IsDisposed);

                // Switching to delete leaves no move folder to check, so the next save can
                // succeed.
                Field<RadioButton>(w, "radioButtonSuppression").Checked = true;

                // Tab 1 holds the extension controls that are set next.
                Field<TabControl>(w, "tabControlParametrage").SelectedIndex = 1;
                Field<CheckBox>(w, "checkBoxExtension").Checked = true;
                Field<TextBox>(w, "textBoxExtToAdd").Text = ".log";
                Field<Button>(w, "buttonAddExt").PerformClick();

                // The public file, then the per-user file again: the settings go back to the per-user file.
                Field<RadioButton>(w, "rbFichierConf_Public").Checked = true;
                Field<RadioButton>(w, "rbFichierConf_Multiple").Checked = true;

                // A successful save closes the window, which disposes it.
                Field<Button>(w, "buttonEnregistrer").PerformClick();
                Assert.True(w.IsDisposed);
            }

            // After the toggle back, CONFIG_FILE still names the per-user file, so the lines below
            // are read from that file.
            Assert.Equal(config, GlobalSettings.CONFIG_FILE);
            string[] lines = File.ReadAllLines(config);
            Assert.Contains(kept + ";*.*", lines);
            Assert.DoesNotContain(removed + ";*.*", lines);
            Assert.Contains("ACTION_AFTER_UPLOAD=DELETE", lines);
            Assert.Contains("SKIP_EXTENSIONS=.log", lines);
            // What LanteNo answers after the window closes: the new files of the saved folders.
            Assert.Equal(1, Utils.GetNewFilesToSend(GlobalSettings.folders));
        }

        [Fact]
        public void RegisteredTasksAreShownBackWithTheirDaysAndTime()
        {
            NewFolder();
            // A fixed registration date, so the label text can be compared exactly.
            DateTime registered = new DateTime(2024, 5, 6, 10, 20, 30);
            using (TaskService ts = new TaskService())
            {
                TaskDefinition aller = ts.NewTask();
                aller.RegistrationInfo.Date = registered;
                // 7.75 h is 07:45, on Monday and Friday only. The test expects the time picker to
                // show 07:45 and exactly those two day boxes checked.
                aller.Triggers.Add(new WeeklyTrigger { StartBoundary = DateTime.Today.AddHours(7.75), DaysOfWeek = DaysOfTheWeek.Monday | DaysOfTheWeek.Friday });
                aller.Triggers.Add(new DailyTrigger { StartBoundary = DateTime.Today.AddHours(7.75), Repetition = new RepetitionPattern(TimeSpan.FromMinutes(30), TimeSpan.Zero, false) });
                aller.Actions.Add(new ExecAction("LanteNoService.exe", "-TASK ALLER"));
                // This task is registered with a user and password logon; the invoice task below
                // is registered without credentials.
                ts.RootFolder.RegisterTaskDefinition("LanteNoTaskSensAller", aller, TaskCreation.CreateOrUpdate, @"DOMAIN\user", "pw", TaskLogonType.Password);

                TaskDefinition fourn = ts.NewTask();
                fourn.RegistrationInfo.Date = registered;
                // 18.5 h is 18:30. AllDays includes Sunday, so the Sunday box must be checked.
                fourn.Triggers.Add(new WeeklyTrigger { StartBoundary = DateTime.Today.AddHours(18.5), DaysOfWeek = DaysOfTheWeek.AllDays });
                fourn.Actions.Add(new ExecAction("LanteNoService.exe", "-TASK FACFOURN"));
                ts.RootFolder.RegisterTaskDefinition("LanteNoTaskFactureFournisseur", fourn);
            }

            using (WindowParametrage w = new WindowParametrage())
            {
                Assert.True(Field<CheckBox>(w, "cbLundiAller").Checked);
                Assert.False(Field<CheckBox>(w, "cbMardiAller").Checked);
                Assert.True(Field<CheckBox>(w, "cbVendrediAller").Checked);
                Assert.False(Field<CheckBox>(w, "cbDimancheAller").Checked);
                Assert.Equal(new TimeSpan(7, 45, 0), Field<DateTimePicker>(w, "timePickerAller").Value.TimeOfDay);
                // The expected label concatenates the date with the current culture's DateTime
                // formatting, so it matches however the window formats it.
                Assert.Equal("Tâche enregistrée le : " + registered, Field<Label>(w, "labelCreationTaskAller").Text);
                Assert.True(Field<CheckBox>(w, "cbDimanche_FacFourn").Checked);
                Assert.Equal(new TimeSpan(18, 30, 0), Field<DateTimePicker>(w, "dtPicker_Tache_FacFourn").Value.TimeOfDay);
                // The invoice task has never run, so its last-run label shows "-".
                Assert.Equal("Dernière exécution : -", Field<Label>(w, "lblLastRun_Tache_FacFourn").Text);
                // No return task was registered: its label keeps the designer text.
                Assert.Equal("Tâche enregistrée le : -", Field<Label>(w, "labelCreationTaskRetour").Text);
            }
        }

        // The account window answered with "LOCAL SYSTEM".
        [Fact]
        public void TaskRegisteredForTheLocalSystemAccountRunsAsSystem()
        {
            string dir = NewFolder();
            using (AnswerDialogs(f =>
            {
                // On the account window, the local system choice is selected. Every form then gets
                // DialogResult OK, which closes a modal form and returns OK to its caller.
                if (f.Controls["radioLocalSystem"] is RadioButton localSystem)
                    localSystem.Checked = true;
                f.DialogResult = DialogResult.OK;
            }))
                Assert.True((bool)typeof(WindowParametrage).GetMethod("InstallationTachePlanifiee", BindingFlags.NonPublic | BindingFlags.Static)
                    .Invoke(null, new object[] { new ParametersTaskInstaller("RETOUR", "1111111", "08:30:00", 0) }));
            // The RETOUR task is saved as LanteNoTaskSensRetour.xml in the tasks folder from
            // NewFolder. Its attributes show the account and logon type used.
            XElement task = XElement.Load(Path.Combine(dir, "tasks", "LanteNoTaskSensRetour.xml"));
            Assert.Equal("SYSTEM", (string)task.Attribute("account"));
            Assert.Equal("ServiceAccount", (string)task.Attribute("logonType"));
        }
    }
}
