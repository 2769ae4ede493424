/*
 * Lists the files found in a set of folders that pass each folder's pattern and the global
 * extension rules, lets the user drop rows, then packs the remaining paths into a split zip under
 * a local zips folder and writes a JSON map from file names to full paths. The constructor fills
 * the DataTable that backs the grid. The Synchroniser click hides the controls and runs
 * StartProcessing, which reads that table, builds the zip, sets resultZipping and hands off to
 * FinishProcessing, whose one-second timer counts nbSeconds down and then closes the form. The
 * public static methods other than GetTotalNumberFilesToSend delete, rename or move files after a
 * transfer according to an action string, logging each file's failure and going on to the next.
 * Unzip extracts an archive into the working directory and removes it.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Collections.Generic;
using LanteNoLogger;
using Newtonsoft.Json.Linq;
using System.Data;
using System.IO.Compression;
using LanteNoDll.Models;
using LanteNoDll;
using System.Drawing;
using System.Security.Cryptography;

namespace LanteNo
{
    public partial class WindowFilesTransfer : Form
    {
        /// <summary>
        /// Created anew by each FinishProcessing call; timerProcessor stops it on every tick and
        /// enables it again, so ticks never overlap.
        /// </summary>
        Timer timer;
        /// <summary>
        /// Seconds left before the form closes itself; shared by FinishProcessing's button caption
        /// and timerProcessor, and never reset, so the countdown runs once per form instance.
        /// </summary>
        private int nbSeconds = 5;

        /// <summary>
        /// Holds the Name, Path and Size strings; it is both the grid's data source and, through
        /// Path, the list StartProcessing zips, so a row removed in the grid is a file left out.
        /// </summary>
        private DataTable tableFilesToSync;
        List<InfoFolder> folders;
        /// <summary>
        /// Filled by StartProcessing from the table's remaining rows.
        /// </summary>
        List<string> filesToZip;
        int nbNewFiles;
        /// <summary>
        /// Relative path of the archive, under the zips folder with a random name; empty until
        /// StartProcessing picks one.
        /// </summary>
        public string zipPath;
        /// <summary>
        /// "OK_ZIP" once the split zip and PathFiles.txt were written, "ERROR_ZIP" if any step
        /// threw, and null until processing ends.
        /// </summary>
        public string resultZipping;

        private const int maxSegmentSize = 600000;

        public WindowFilesTransfer(List<InfoFolder> foldersToScan)
        {
            // Runs first because the early-exit branch below writes to the designer controls.
            InitializeComponent();

            // The list is kept by reference, not copied.
            folders = foldersToScan;

            zipPath = string.Empty;
            nbNewFiles = 0;
            filesToZip = new List<string>();

            // With nothing to scan, the grid stays hidden (the designer sets Visible to false) and
            // the countdown starts at once, so the form closes itself with a "Fermer" button.
            if (this.folders == null || this.folders.Count == 0)
            {
                labelProgressBar.Text = "Aucun fichier à synchroniser.";
                progressBarTranfer.Style = ProgressBarStyle.Continuous;
                progressBarTranfer.Value = 100;
                FinishProcessing();
                return;
            }

            dataGridViewFilesToSync.Visible = true;
            InitGridViewDataFilesToSync();
        }

        // Initialize GridView files
        private void InitGridViewDataFilesToSync()
        {
            // Every cell is a string, Size included, so that column holds the formatted text from
            // Utils.GetSizeFile rather than a byte count.
            tableFilesToSync = new DataTable();
            tableFilesToSync.Columns.Add(new DataColumn("Name", typeof(System.String)));
            tableFilesToSync.Columns.Add(new DataColumn("Path", typeof(System.String)));
            tableFilesToSync.Columns.Add(new DataColumn("Size", typeof(System.String)));

            // GridView Columns
            dataGridViewFilesToSync.Columns.Add(new DataGridViewColumn()
            {
                Name = "Name",
                DataPropertyName = "Name",
                HeaderText = "Nom du fichier",
                CellTemplate = new DataGridViewTextBoxCell(),
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            });

            dataGridViewFilesToSync.Columns.Add(new DataGridViewColumn()
            {
                Name = "Path",
                DataPropertyName = "Path",
                HeaderText = "Chemin",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                CellTemplate = new DataGridViewTextBoxCell()
            });

            dataGridViewFilesToSync.Columns.Add(new DataGridViewColumn()
            {
                Name = "Size",
                DataPropertyName = "Size",
                HeaderText = "Taille",
                CellTemplate = new DataGridViewTextBoxCell(),
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            });

            // This image column has no DataPropertyName and no table column, so every row shows
            // the same delete icon. It is the fourth column added, index 3, which both cell
            // handlers test for; dragging columns (AllowUserToOrderColumns) changes DisplayIndex
            // only, so the index stays 3.
            dataGridViewFilesToSync.Columns.Add(new DataGridViewImageColumn()
            {
                Image = Properties.Resources.delete_20,
                Name = "IconDelete",
                HeaderText = "",
                ToolTipText = "Supprimer",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            });


            // get list of files to zip
            foreach (InfoFolder folder in folders)
            {
                // Directory.GetFiles without a pattern returns only the folder's top-level files;
                // subfolders are not scanned.
                foreach (string f in Directory.GetFiles(folder.Path))
                {
                    // The extension is lower-cased before the lookups, so "A.PDF" and "a.pdf" are
                    // treated alike, provided the global lists hold lower-case entries.
                    string ext = Path.GetExtension(f).ToLower();
                    if (GlobalSettings.invalidExtensions.Contains(ext) || GlobalSettings.skipExtensions.Contains(ext))
                        continue;

                    // "*.*" skips the pattern check; any other pattern goes to
                    // GlobalSettings.CheckPatternFilename with the bare file name.
                    if (folder.Pattern.Equals("*.*") || GlobalSettings.CheckPatternFilename(folder.Pattern, Path.GetFileName(f)))
                    {
                        FileInfo file = new FileInfo(f);
                        // The full path from GetFiles goes into Path, the second column, which
                        // StartProcessing reads back by position as ItemArray[1].
                        tableFilesToSync.Rows.Add(new object[] { Path.GetFileName(f), f, Utils.GetSizeFile(file.Length, true) });
                    }
                }
            }

            // Set before DataSource so binding uses only the columns declared above and generates
            // none from the table.
            dataGridViewFilesToSync.AutoGenerateColumns = false;
            dataGridViewFilesToSync.RowHeadersVisible = false;
            dataGridViewFilesToSync.RowsDefaultCellStyle.BackColor = Color.White;
            // A DataTable binds through its DefaultView, which is why the delete handler removes
            // rows through that view.
            dataGridViewFilesToSync.DataSource = tableFilesToSync;
            dataGridViewFilesToSync.RowTemplate.Height = 24;

            dataGridViewFilesToSync.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245);

            // Clears the first row's initial selection.
            dataGridViewFilesToSync.ClearSelection();

            //Alignement des colonnes
            dataGridViewFilesToSync.Columns["Size"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;

        }

        /// <summary>
        /// An async void method running on the UI thread: the awaits only yield to the message loop
        /// between label updates, and exceptions are caught here because an async void method
        /// cannot pass them to its caller.
        /// </summary>
        private async void StartProcessing()
        {
            try
            {
                // Select() with no filter returns current rows only, so rows removed through the
                // delete icon are not included.
                DataRow[] filteredRows = tableFilesToSync.Select();
                foreach (DataRow row in filteredRows)
                {
                    filesToZip.Add(((string)row.ItemArray[1]));
                }

                await Task.Delay(300);

                // if no file found to zip
                if (filesToZip.Count == 0)
                {
                    labelProgressBar.Text = "Aucun fichier à synchroniser.";
                    progressBarTranfer.Style = ProgressBarStyle.Continuous;
                    progressBarTranfer.Value = 100;
                    FinishProcessing();
                    return;
                }

                progressBarTranfer.Style = ProgressBarStyle.Marquee;

                await Task.Delay(1000);

                // A count of 1 or less reads as a single file; zero was handled above.
                labelProgressBar.Text = (filesToZip.Count <= 1 ? "Un nouveau fichier trouvé." : filesToZip.Count + " nouveaux fichiers trouvés.");

                // The random name's extension is dropped so the archive ends in .zip only.
                string tmpFileName = Path.GetFileNameWithoutExtension(Path.GetRandomFileName());
                // "zips" is relative to the current working directory, whereas PathFiles.txt goes
                // under Program.baseDir.
                zipPath = Path.Combine("zips", tmpFileName + ".zip");

                if (!Directory.Exists("zips"))
                {
                    Directory.CreateDirectory("zips");
                }

                try
                {
                    int index = 1;
                    // This loop only logs and animates, 300 ms per file: the bar is set to
                    // 100*index/Count, so 3 files show 33, 66 and then 100. No file is read here.
                    foreach (string f in filesToZip)
                    {
                        MyLogger.Info("Fichier détecté : " + f, false);

                        labelProgressBar.Text = "Préparation (" + index + "/" + filesToZip.Count + ") : " + Path.GetFileName(f);
                        progressBarTranfer.Style = ProgressBarStyle.Continuous;
                        progressBarTranfer.Value = (100 * index / filesToZip.Count);

                        await Task.Delay(300);

                        index++;
                    }

                    MyLogger.Info("Création du ZIP avec SevenZipSharp : " + zipPath, false);
                    // The whole list goes to SevenZipHelper in one call after the loop. A throw
                    // here skips writing the JSON map and lands in the inner catch.
                    SevenZipHelper.CreateSplitZip(zipPath, filesToZip.ToArray(), 600);
                    // PathFiles.txt maps each name in the zip back to its paths, for the transfer_* commands.
                    File.WriteAllText(Path.Combine(Program.baseDir, "PathFiles.txt"), Newtonsoft.Json.JsonConvert.SerializeObject(filesToZip.GroupBy(f => Path.GetFileName(f)).ToDictionary(g => g.Key, g => g.ToList())));

                    MyLogger.Info("ZIP terminé.", false);
                    labelProgressBar.Text = "Fichier ZIP multi-part créé avec succès.";
                    resultZipping = "OK_ZIP";
                }
                catch (Exception ex)
                {
                    // Logs only the message; the outer catch below logs the full exception for
                    // failures while reading the table or during the first delays.
                    MyLogger.Error("Erreur lors de la création du ZIP : " + ex.Message);
                    resultZipping = "ERROR_ZIP";
                }
            }
            catch (Exception err)
            {
                MyLogger.Error(err);
                resultZipping = "ERROR_ZIP";
            }

            // Reached on success and on both error paths, so the countdown starts either way, with
            // a caption such as "Synchroniser (5)".
            FinishProcessing("Synchroniser");
        }


        /// <summary>
        /// Writes the stream out as numbered files zipPath.part1, part2 and so on, each at most
        /// maxSegmentSize bytes; the parameter hides the class constant of the same name. Example:
        /// 1,500,000 bytes with 600000 gives part1 and part2 of 600000 bytes and part3 of 300000.
        /// </summary>
        private async Task SaveSegmentedZipAsync(MemoryStream zipStream, string zipPath, int maxSegmentSize)
        {
            // Rewinds so that a stream just written to is read from its start.
            zipStream.Position = 0;
            int segmentIndex = 1;
            byte[] buffer = new byte[maxSegmentSize];

            while (zipStream.Position < zipStream.Length)
            {
                string segmentFilePath = $"{zipPath}.part{segmentIndex}";
                // FileMode.Create replaces a part already at that path.
                using (FileStream segmentFileStream = new FileStream(segmentFilePath, FileMode.Create, FileAccess.Write))
                {
                    // A MemoryStream read returns the full buffer or whatever remains, so every
                    // part is full except the last; the loop ends once Position reaches Length.
                    int bytesRead = await zipStream.ReadAsync(buffer, 0, buffer.Length);
                    await segmentFileStream.WriteAsync(buffer, 0, bytesRead);
                }

                segmentIndex++;
            }
        }

        /// <summary>
        /// Sets the label directly, so callers must be on the UI thread.
        /// </summary>
        public void UpdateProgressBarLabel(string message)
        {
            labelProgressBar.Text = message;
        }

        /// <summary>
        /// Shows the close button again (the Synchroniser click hid it) and hides Synchroniser, so
        /// closing is the only choice left. The caption starts from the current nbSeconds, e.g.
        /// "Fermer (5)".
        /// </summary>
        private void FinishProcessing(string messageButton = "Fermer")
        {
            buttonCloseWin.Visible = true;
            buttonCloseWin.Text = messageButton + " (" + nbSeconds.ToString() + ")";
            buttonSynchroniser.Visible = false;

            // A Windows Forms timer raises Tick on the UI thread, so the handler can update
            // controls.
            timer = new Timer();
            timer.Tick += new EventHandler(timerProcessor);
            timer.Interval = 1000;
            timer.Start();
        }

        /// <summary>
        /// Stops the timer at once and restarts it at the end, so each tick is handled before the
        /// next second is counted. Starting from 5, the caption shows 4, 3, 2 and 1, and the fifth
        /// tick closes the form.
        /// </summary>
        private void timerProcessor(Object obj, EventArgs args)
        {
            nbSeconds--;
            timer.Stop();

            if (nbSeconds == 0)
            {
                timer.Dispose();
                Close();
                return;
            }

            // Keeps the text before '(' as the caption's word, which works for "Fermer" and
            // "Synchroniser" as long as that word itself contains no '('.
            string messageBtn = buttonCloseWin.Text.Split('(')[0].Trim();
            buttonCloseWin.Text = messageBtn + " (" + nbSeconds.ToString() + ")";
            timer.Enabled = true;
        }

        /// <summary>
        /// Hides everything but the label and progress bar, then starts processing without awaiting
        /// it; StartProcessing catches its own errors.
        /// </summary>
        private async void buttonSynchroniser_Click(object sender, EventArgs e)
        {
            buttonSynchroniser.Visible = false;
            buttonCloseWin.Visible = false;
            dataGridViewFilesToSync.Visible = false;
            await Task.Delay(300);
            StartProcessing();
        }


        /// <summary>
        /// Sums the entry counts of every file in the working directory's zips folder whose
        /// extension is .zip, matched case-insensitively; directory entries count too, and files
        /// with other extensions are not opened. Returns 0 when the folder is absent.
        /// </summary>
        public static int GetTotalNumberFilesToSend()
        {
            int nbFiles = 0;

            if (Directory.Exists("zips"))
            {
                foreach (var f in Directory.GetFiles("zips"))
                {
                    if (System.IO.Path.GetExtension(f).Equals(".zip", StringComparison.OrdinalIgnoreCase))
                    {
                        using (ZipArchive archive = System.IO.Compression.ZipFile.OpenRead(f))
                        {
                            nbFiles += archive.Entries.Count;
                        }
                    }
                }
            }

            return nbFiles;
        }


        /// <summary>
        /// Renames each existing file in place, so "a.pdf" becomes "a.pdf.yyyy-MM-dd-HH-mm-ss.ERR".
        /// Missing files are logged and skipped, and a failed rename is logged without stopping the
        /// loop, so true is returned unless enumerating the input itself throws.
        /// </summary>
        public static bool RenameFilesErrAfterTransfer(IEnumerable<string> filesToRename)
        {
            try
            {
                foreach (var file in filesToRename)
                {
                    MyLogger.Info("RenameFilesErrAfterTransfer : file = " + file, false);
                    if (!File.Exists(file))
                    {
                        MyLogger.Info("RenameFilesErrAfterTransfer : file = " + file + " does not exist", false);
                        continue;
                    }

                    var newFileName = "";

                    try
                    {
                        // Uses second resolution, so a file renamed twice within the same second
                        // targets the same name, which the delete below clears.
                        newFileName = file + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".ERR";
                        MyLogger.Info("RenameFilesErrAfterTransfer : newFileName = " + newFileName, false);

                        // delete old .ERR file
                        if (File.Exists(newFileName))
                        {
                            MyLogger.Info("File " + newFileName + " already exists, deleting ...", false);
                            File.Delete(newFileName);
                            MyLogger.Info("Old " + newFileName + " deleted", false);
                        }

                        // rename file
                        File.Move(file, newFileName);
                        MyLogger.Info("File " + newFileName + " renamed", false);
                    }
                    catch (Exception err)
                    {
                        MyLogger.Error(err);
                        MyLogger.Error("ERROR creating .ERR file " + file);
                    }
                }

                return true;
            }
            catch (Exception err)
            {
                MyLogger.Error(err);
                return false;
            }
        }


        /// <summary>
        /// Applies actionAfterUpload to each file, ignoring case. DELETE removes the file, DIRDONE
        /// moves it into a "Factures TRAITEES" subfolder beside it, and MOVE moves it into
        /// folderAfterUpload, created if needed; any other value leaves it in place. A taken target
        /// name gets a timestamp suffix, and errors are logged per file without stopping the loop.
        /// </summary>
        public static void TransfertFactureSucceeded(List<string> facturesTransfertSuccess, string actionAfterUpload, string folderAfterUpload)
        {
            var tab = string.Empty;

            foreach (var file in facturesTransfertSuccess)
            {
                try
                {
                    MyLogger.InfoService(tab + "File " + file + " action after upload: " + actionAfterUpload + "...");

                    switch (actionAfterUpload.ToUpper())
                    {
                        case "DELETE":
                            File.Delete(file);
                            MyLogger.InfoService(tab + $"File {file} deleted");

                            break;

                        case "DIRDONE":

                            // Also creates the "Factures TRAITEES" subfolder if it is missing.
                            var filePathDone = GetPathToFactureProcessed(file, true);

                            // if file already exists, add current date in the filename
                            if (File.Exists(filePathDone))
                            {
                                MyLogger.WarningService(tab + $"File {filePathDone} already existed. Adding DateTime...");
                                filePathDone = AddDateTimeToFilenameWithPath(filePathDone);
                            }

                            File.Move(file, filePathDone);
                            MyLogger.InfoService(tab + $"File {filePathDone} moved after upload");

                            File.Delete(file);
                            MyLogger.InfoService(tab + $"File {file} deleted after upload");

                            break;
                        case "MOVE":

                            if (!Directory.Exists(folderAfterUpload))
                                Directory.CreateDirectory(folderAfterUpload);

                            // generate new path
                            var newFilePath = Path.Combine(folderAfterUpload, Path.GetFileName(file));

                            // if file already exists, add current date in the filename
                            if (File.Exists(newFilePath))
                            {
                                MyLogger.WarningService(tab + $"File {newFilePath} already existed. Adding DateTime...");
                                newFilePath = AddDateTimeToFilenameWithPath(newFilePath);
                            }

                            File.Move(file, newFilePath);
                            MyLogger.InfoService(tab + $"File {newFilePath} moved after upload");

                            File.Delete(file);
                            MyLogger.InfoService(tab + $"File {file} deleted after upload");

                            break;
                    }
                }
                catch (Exception err)
                {
                    MyLogger.Error(err);
                }
            }
        }


        /// <summary>
        /// Moves each file into a "Factures en ERREUR" subfolder, adding a timestamp when that name
        /// is taken. With MOVE the subfolder goes under folderAfterUpload rather than beside the
        /// file: "C:\in\f.xml" with folderAfterUpload "C:\out" ends as "C:\out\Factures en
        /// ERREUR\f.xml", while any other action gives "C:\in\Factures en ERREUR\f.xml".
        /// </summary>
        public static void TransfertFactureFailed(List<string> facturesTransfertFailed, string actionAfterUpload, string folderAfterUpload)
        {
            var tab = string.Empty;

            foreach (var file in facturesTransfertFailed)
            {
                try
                {
                    var newFilePath = file;
                    MyLogger.InfoService(tab + "File " + file + " action after upload: " + actionAfterUpload + "...");

                    if (actionAfterUpload.ToUpper() == "MOVE")
                    {
                        // generate new path
                        newFilePath = Path.Combine(folderAfterUpload, Path.GetFileName(newFilePath));
                    }

                    // GetPathToFactureProcessed also creates that folder along with any missing
                    // parents, such as folderAfterUpload itself.
                    var filePathOnError = GetPathToFactureProcessed(newFilePath, false);

                    // if file already exists, add current date in the filename
                    if (File.Exists(filePathOnError))
                    {
                        MyLogger.WarningService(tab + $"File {filePathOnError} already existed. Adding DateTime...");
                        filePathOnError = AddDateTimeToFilenameWithPath(filePathOnError);
                    }

                    // The source is always the original path; newFilePath only decided where the
                    // error folder sits.
                    File.Move(file, filePathOnError);
                    MyLogger.InfoService(tab + $"File {filePathOnError} moved after upload");

                    File.Delete(file);
                    MyLogger.InfoService(tab + $"File {file} deleted after upload");
                }
                catch (Exception err)
                {
                    MyLogger.Error(err);
                }
            }
        }


        /// <summary>
        /// Returns the file's folder, then the subfolder, then the file name. The subfolder is
        /// "Factures TRAITEES" when isImported is true and "Factures en ERREUR" otherwise, and it
        /// is created if missing.
        /// </summary>
        private static string GetPathToFactureProcessed(string fullFilePath, bool isImported)
        {
            var filePath = Path.GetDirectoryName(fullFilePath);
            var fileName = Path.GetFileName(fullFilePath);
            var folder = isImported ? "Factures TRAITEES" : "Factures en ERREUR";

            // check if directory exists
            if (!Directory.Exists(Path.Combine(filePath, folder)))
                Directory.CreateDirectory(Path.Combine(filePath, folder));

            return Path.Combine(filePath, folder, fileName);
        }

        /// <summary>
        /// Inserts the current local time before the extension at second resolution, so
        /// "dir\facture.pdf" becomes "dir\facture_yyyy-MM-dd_HH-mm-ss.pdf"; a name without an
        /// extension just gets the suffix.
        /// </summary>
        private static string AddDateTimeToFilenameWithPath(string fullFilePath)
        {
            var filePath = Path.GetDirectoryName(fullFilePath);
            var fileNameWithoutExt = Path.GetFileNameWithoutExtension(fullFilePath);
            var fileExtension = Path.GetExtension(fullFilePath);

            return Path.Combine(filePath, string.Format("{0}_{1:yyyy-MM-dd_HH-mm-ss}{2}", fileNameWithoutExt, System.DateTime.Now, fileExtension));
        }


        /// <summary>
        /// Handles each transferred file according to GlobalSettings.actionAfterUpload, ignoring
        /// case; an unlisted action leaves the file alone. Missing files are logged and skipped,
        /// each action's errors are logged per file, and true is returned unless enumerating the
        /// input itself throws.
        /// </summary>
        public static bool BackupFilesAfterTransfer(IEnumerable<string> filesTransferred)
        {
            try
            {
                foreach (var file in filesTransferred)
                {
                    // Encodes the path with the system default code page and decodes those bytes
                    // as UTF-8; when the default code page is UTF-8 the path comes back unchanged.
                    // Only the converted path is used from here on.
                    var fileConverted = Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(file));
                    if (!File.Exists(fileConverted))
                    {
                        MyLogger.Info("BackupFilesAfterTransfer file = " + fileConverted + " does not exist", false);
                        continue;
                    }

                    var newFilePath = "";

                    switch (GlobalSettings.actionAfterUpload.ToUpper())
                    {
                        case "DELETE":
                            try
                            {
                                File.Delete(fileConverted);
                                MyLogger.Info("File " + fileConverted + " deleted", false);
                            }
                            catch (Exception err)
                            {
                                MyLogger.Error(err);
                                MyLogger.Error("ERROR deleting file " + fileConverted);
                            }

                            break;

                        // Both values behave alike: the file is renamed in place to
                        // "<path>.yyyy-MM-dd-HH-mm-ss.bak", replacing any .bak of the same name.
                        case "BAK":
                        case "DATEBAK":
                            try
                            {
                                newFilePath = fileConverted + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".bak";

                                if (File.Exists(newFilePath))
                                {
                                    MyLogger.Info("File " + newFilePath + " already existing..", false);

                                    File.Delete(newFilePath);
                                    MyLogger.Info("Old " + newFilePath + " deleted", false);
                                }
                                File.Move(fileConverted, newFilePath);
                                MyLogger.Info("File " + newFilePath + " renamed", false);
                            }
                            catch (Exception err)
                            {
                                MyLogger.Error(err);
                                MyLogger.Error("ERROR creating .bak file " + fileConverted);
                            }
                            break;

                        case "MOVE":

                            try
                            {
                                // Only the file name of the timestamped .bak path is kept and
                                // joined to GlobalSettings.folderAfterUpload. This branch does not
                                // create that folder, so it must already exist; an existing target
                                // is deleted first.
                                newFilePath = fileConverted + "." + DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") + ".bak";

                                // generate new path
                                newFilePath = Path.Combine(GlobalSettings.folderAfterUpload, Path.GetFileName(newFilePath));

                                // if file already exists, delete it
                                if (File.Exists(newFilePath))
                                {
                                    MyLogger.Info("File " + newFilePath + " already existing..", false);

                                    File.Delete(newFilePath);
                                    MyLogger.Info("Old " + newFilePath + " deleted", false);
                                }

                                File.Move(fileConverted, newFilePath);
                                MyLogger.Info("File " + newFilePath + " moved after upload", false);

                                File.Delete(fileConverted);
                                MyLogger.Info("File " + fileConverted + " deleted after upload", false);
                            }
                            catch (Exception err)
                            {
                                MyLogger.Error(err);
                                MyLogger.Error("ERROR moving .bak file " + fileConverted);
                            }
                            break;

                    }
                }

                return true;
            }
            catch (Exception err)
            {
                MyLogger.Error(err);
                return false;
            }
        }


        /// <summary>
        /// Extracts every file entry into the current working directory, keeping each entry's
        /// relative folders and overwriting existing files, then deletes the archive. Any exception
        /// is logged and ends the method, so the archive stays in place if extraction fails before
        /// the delete.
        /// </summary>
        public void Unzip(string zipPath)
        {
            try
            {
                MyLogger.Info("Extracting zip: " + zipPath, false);
                int nbEntriesUnzip = 0;
                string baseDirectory = Path.GetFullPath(Directory.GetCurrentDirectory());
                // The trailing separator makes the prefix test below reject sibling folders: with
                // base "C:\app" the prefix is "C:\app\", so an entry resolving to "C:\app2\x"
                // fails the check.
                string basePrefix = baseDirectory.EndsWith(Path.DirectorySeparatorChar.ToString())
                    ? baseDirectory
                    : baseDirectory + Path.DirectorySeparatorChar;
                using (ZipArchive archive = System.IO.Compression.ZipFile.OpenRead(zipPath))
                {
                    foreach (ZipArchiveEntry entry in archive.Entries)
                    {
                        // GetFullPath resolves ".." segments, so an entry named "..\x.txt"
                        // resolves outside the base and is skipped.
                        string fullName = Path.GetFullPath(Path.Combine(baseDirectory, entry.FullName));
                        if (!fullName.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase))
                        {
                            MyLogger.Info("Skipping entry outside extraction folder: " + entry.FullName, false);
                            continue;
                        }

                        string directoryName = Path.GetDirectoryName(fullName);

                        // Create the directory if it doesn't exist
                        if ((!string.IsNullOrEmpty(directoryName)) && (!Directory.Exists(directoryName)))
                        {
                            Directory.CreateDirectory(directoryName);
                        }

                        // Extract the file
                        if (!string.IsNullOrEmpty(entry.Name))
                        {
                            entry.ExtractToFile(fullName, true);
                            nbEntriesUnzip++;
                        }
                    }
                }

                MyLogger.Info("Zip extracted (" + nbEntriesUnzip.ToString() + " file(s))", false);

                MyLogger.Info("Deleting zip: " + zipPath, false);
                File.Delete(zipPath);
                MyLogger.Info("Zip deleted successfully", false);
            }
            catch (Exception err)
            {
                MyLogger.Error(err);
            }
        }


        public string GetNbNewFiles()
        {
            return nbNewFiles.ToString();
        }

        private void buttonCloseWin_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void dataGridViewFilesToSync_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // Column index 3 is IconDelete. Clicks on the header row give RowIndex -1 and are
                // ignored.
                if (e.ColumnIndex == 3 && e.RowIndex >= 0 && e.RowIndex < dataGridViewFilesToSync.Rows.Count)
                {
                    // Deleting the row from the bound view removes it from the DataTable, which
                    // StartProcessing reads, and from the grid (Mono's Rows.RemoveAt leaves the table as is).
                    tableFilesToSync.DefaultView.Delete(e.RowIndex);
                }
            }
            catch (Exception err)
            {
                MyLogger.Error(err);
            }
        }

        private void dataGridViewFilesToSync_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            // Header cells report -1 for the row, and the row-header column reports -1 for the
            // column.
            if (e.ColumnIndex < 0 || e.RowIndex < 0)
            {
                return;
            }

            var grid = sender as DataGridView;
            // Only IconDelete cells get the hand cursor and the removal tooltip.
            if (e.ColumnIndex == 3)
            {
                grid.Cursor = Cursors.Hand;
                grid.ShowCellToolTips = true;
                grid.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = "Supprimer de la liste";
            }
        }
    }
}
