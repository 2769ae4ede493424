/*
 * Event handlers and persistence for the settings form: folder grids, excluded extensions,
 * after-upload actions, and scheduled-task and service installation. Each folder grid is bound to
 * a DataTable (tableFoldersAller, tableFoldersRetour, tableFacFournFolders,
 * tableFacClientFolders). Add and delete clicks edit those tables, and nothing reaches
 * GlobalSettings until SaveSettings runs. SaveSettings checks the controls section by section and
 * copies values into GlobalSettings. It stops with false at the first invalid path, so sections
 * already processed keep their new values. EnregisterParametrage then writes the ini file. The two
 * task buttons turn checkboxes and pickers into a ParametersTaskInstaller, then pass it to
 * VerifyParametres and InstallationTachePlanifiee.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.DirectoryServices.AccountManagement;

using LanteNoLogger;
using LanteNoDll;
using LanteNoDll.Models;


namespace LanteNo
{
    public partial class WindowParametrage : Form
    {
        /// <summary>
        /// Builds the return-folder grid with five columns at fixed indices: 0 Icon, 1 FileType, 2
        /// FolderName, 3 FolderPath, 4 IconDelete. The CellClick handler relies on index 4 being
        /// the delete icon. The DataTable holds FolderName, FolderPath, FileType in that order, and
        /// SaveSettings reads them back by position.
        /// </summary>
        private void InitializeGridViewFoldersRetour()
        {
            tableFoldersRetour = new DataTable();
            tableFoldersRetour.Columns.Add(new DataColumn("FolderName", typeof(string)));
            tableFoldersRetour.Columns.Add(new DataColumn("FolderPath", typeof(string)));
            tableFoldersRetour.Columns.Add(new DataColumn("FileType", typeof(string)));

            // Removes existing columns so that a second call does not stack a second set of
            // columns.
            dataGridViewFoldersRetour.Columns.Clear();

            dataGridViewFoldersRetour.Columns.Add(new DataGridViewImageColumn()
            {
                Image = Properties.Resources.folder,
                Name = "Icon",
                HeaderText = "",
                ToolTipText = "Accèder au répertoire",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            });

            dataGridViewFoldersRetour.Columns.Add(new DataGridViewColumn()
            {
                Name = "FileType",
                DataPropertyName = "FileType",
                HeaderText = "Type de fichier",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                CellTemplate = new DataGridViewTextBoxCell()
            });

            dataGridViewFoldersRetour.Columns.Add(new DataGridViewColumn()
            {
                Name = "FolderName",
                DataPropertyName = "FolderName",
                HeaderText = "Répertoire",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill,
                CellTemplate = new DataGridViewTextBoxCell()
            });

            dataGridViewFoldersRetour.Columns.Add(new DataGridViewColumn()
            {
                Name = "FolderPath",
                DataPropertyName = "FolderPath",
                HeaderText = "Chemin complet du répertoire",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells,
                CellTemplate = new DataGridViewTextBoxCell()
            });

            dataGridViewFoldersRetour.Columns.Add(new DataGridViewImageColumn()
            {
                Image = Properties.Resources.delete_20,
                Name = "IconDelete",
                HeaderText = "",
                ToolTipText = "Supprimer le répertoire",
                AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            });

            // Seeds the table from the stored return folders; a null or empty list leaves the grid
            // empty.
            List<InfoFolderRetour> foldersRetour = GlobalSettings.foldersRetour;

            if (foldersRetour != null && foldersRetour.Count > 0)
            {
                foreach (var infoFolderRetour in foldersRetour)
                {
                    tableFoldersRetour.Rows.Add(infoFolderRetour.FolderName, infoFolderRetour.FolderPath, infoFolderRetour.TypeFichier);
                }
            }

            // Set before DataSource is assigned, so binding does not generate extra columns from
            // the three table columns. The grid columns map to the table through DataPropertyName
            // instead.
            dataGridViewFoldersRetour.AutoGenerateColumns = false;
            // Cells cannot be edited in place; rows leave only through the delete-icon column.
            dataGridViewFoldersRetour.ReadOnly = true;
            dataGridViewFoldersRetour.RowHeadersVisible = false;
            dataGridViewFoldersRetour.AllowUserToDeleteRows = true;

            dataGridViewFoldersRetour.DataSource = tableFoldersRetour;

            dataGridViewFoldersRetour.RowsDefaultCellStyle.BackColor = Color.White;
            dataGridViewFoldersRetour.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245);

            dataGridViewFoldersRetour.ClearSelection();
        }

        /// <summary>
        /// Black text marks a real selection, as opposed to the grey placeholder that AddFolder
        /// restores.
        /// </summary>
        private void SelectFolderToAdd(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    textBoxFolderToAdd.ForeColor = Color.Black;
                    textBoxFolderToAdd.Text = fbd.SelectedPath;
                }
            }
        }

        /// <summary>
        /// Adds a row to tableFoldersAller only after checking that the text is non-empty and names
        /// an existing directory.
        /// </summary>
        private void AddFolder(object sender, EventArgs e)
        {
            string folderPath = textBoxFolderToAdd.Text;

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

            // Directory.GetFiles with no search option counts only files directly in the folder,
            // not in subfolders. That count is stored as NbFiles, with "*.*" as the starting
            // pattern.
            string[] files = Directory.GetFiles(folderPath);

            // Values go in as Name, Path, NbFiles, Pattern, the columns SaveSettings later reads
            // by name. NbFiles must stay an int because SaveSettings casts it.
            tableFoldersAller.Rows.Add(Path.GetFileName(folderPath), folderPath, files.Length, "*.*");
            dataGridViewFolder.DataSource = tableFoldersAller;
            dataGridViewFolder.Refresh();

            // Resets the box to its grey placeholder so the next selection starts clean.
            textBoxFolderToAdd.ForeColor = Color.Gray;
            textBoxFolderToAdd.Text = PLACEHOLDER_FOLDER_SELECTION;
        }

        /// <summary>
        /// Empties only the in-memory table before closing; GlobalSettings is untouched because
        /// SaveSettings is not called.
        /// </summary>
        private void ClearAndClose(object sender, EventArgs e)
        {
            tableFoldersAller.Clear();
            this.Close();
        }

        /// <summary>
        /// Saves in two stages: SaveSettings fills GlobalSettings, then SaveFichierIni writes it
        /// out. A non-empty msg from SaveFichierIni counts as an error and keeps the form open.
        /// </summary>
        private void EnregisterParametrage(object sender, EventArgs e)
        {
            if (!SaveSettings())
                return;

            String msg = String.Empty;
            GlobalSettings.SaveFichierIni(ref msg, rbFichierConf_Public.Checked);
            if (!string.IsNullOrEmpty(msg))
            {
                MessageBox.Show("Une erreur s'est produite : " + msg, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            this.Close();
        }

        /// <summary>
        /// Runs the sections in a fixed order: script, extensions, actions, sender folders, return
        /// folders, supplier invoices, client invoices. Any failed check shows a message and
        /// returns false immediately. GlobalSettings.UpdateConfigFile is reached only when every
        /// check passes.
        /// </summary>
        private bool SaveSettings()
        {
            #region Scripts 
            // The script path becomes null when the option is unchecked or the box is blank. A
            // non-blank path must name an existing file, or saving stops.
            if (checkBoxScrpitToExecute.Checked)
            {
                if (textBoxScriptPath.Text.Trim().Length > 0)
                {
                    if (!File.Exists(textBoxScriptPath.Text))
                    {
                        MessageBox.Show("Le fichier de script spécifié n'est pas valide. Veuillez saisir un chemin valide.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return false;
                    }
                    else
                        GlobalSettings.PathScriptApresRecuperation = textBoxScriptPath.Text;
                }
                else
                    GlobalSettings.PathScriptApresRecuperation = null;
            }
            else
                GlobalSettings.PathScriptApresRecuperation = null;
            #endregion

            #region Extensions 
            // The list is rebuilt from scratch each save, so an unchecked option stores an empty
            // list. A row is kept only when its ErrorText is empty (CellLeave sets that text) and
            // its value is not null.
            List<string> skipExt = new List<string>();

            if (checkBoxExtension.Checked)
            {
                for (int i = 0; i < dataGridViewExtension.Rows.Count; i++)
                {
                    DataGridViewCell cell = dataGridViewExtension.Rows[i].Cells["Extension"];
                    if (String.IsNullOrEmpty(cell.ErrorText) && cell.Value != null)
                    {
                        skipExt.Add(cell.Value.ToString());
                    }
                }
            }

            GlobalSettings.skipExtensions = skipExt;
            #endregion

            #region Actions 

            // Cleared first so that only the MOVE choice leaves a folder behind.
            GlobalSettings.folderAfterUpload = "";


            // Each choice maps to a fixed code string. If none of the three radios is checked,
            // actionAfterUpload keeps its previous value.
            if (radioButtonDateBak.Checked)
                GlobalSettings.actionAfterUpload = "DATEBAK";
            else if (radioButtonSuppression.Checked)
                GlobalSettings.actionAfterUpload = "DELETE";
            else if (radioButtonDeplacer.Checked)
            {
                // MOVE is accepted only for an existing directory; otherwise saving stops here.
                if (Directory.Exists(textboxDossierDeplacement.Text))
                {
                    GlobalSettings.actionAfterUpload = "MOVE";
                    GlobalSettings.folderAfterUpload = textboxDossierDeplacement.Text;
                }
                else
                {
                    MessageBox.Show("Le chemin spécifié n'est pas valide. Veuillez saisir un répertoire valide.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }

            #endregion
            #region Emetteur 

            List<InfoFolder> infoFolders = new List<InfoFolder>();
            // DataTable.Select() with no arguments returns current rows only, so rows removed
            // through DataRowView.Delete in the grid are not saved. The casts need Name, Path and
            // Pattern as strings and NbFiles as an int.
            foreach (DataRow thisRow in tableFoldersAller.Select())
            {
                InfoFolder info = new InfoFolder((string)thisRow["Name"], (string)thisRow["Path"], (int)thisRow["NbFiles"], (string)thisRow["Pattern"]);
                infoFolders.Add(info);
            }
            GlobalSettings.folders = infoFolders;
            #endregion

            #region Récepteur 
            List<InfoFolderRetour> infoFoldersRetour = new List<InfoFolderRetour>();
            foreach (DataRow thisRow in tableFoldersRetour.Select())
            {
                // Reads by position: index 1 is FolderPath and index 2 is FileType, matching the
                // column order set in InitializeGridViewFoldersRetour. The FolderName at index 0
                // is not used.
                string folderPath = (string)thisRow.ItemArray[1];
                string typeFichier = InfoFolderRetour.GetFichierShortFromTypeFichier((string)thisRow.ItemArray[2]);
                InfoFolderRetour infoFolder = new InfoFolderRetour(folderPath, typeFichier);
                infoFoldersRetour.Add(infoFolder);
            }
            GlobalSettings.foldersRetour = infoFoldersRetour;

            // Stored along with the return folders whatever its state.
            GlobalSettings.LancerScriptPostTeletran = cbLancePostTeletrans.Checked;
            #endregion

            #region Facture fourn 
            List<InfoFolder> infoFacFournFolders = new List<InfoFolder>();
            // Same row-to-InfoFolder conversion as the sender section, applied to the
            // supplier-invoice table.
            foreach (DataRow thisRow in tableFacFournFolders.Select())
            {
                InfoFolder info = new InfoFolder((string)thisRow["Name"], (string)thisRow["Path"], (int)thisRow["NbFiles"], (string)thisRow["Pattern"]);
                infoFacFournFolders.Add(info);
            }
            GlobalSettings.foldersFacFourn = infoFacFournFolders;

            // Same mapping as the first action block, with DIRDONE in place of DATEBAK. MOVE again
            // requires an existing directory.
            if (rBtn_FacFourn_DirDone.Checked)
                GlobalSettings.actionAfterUploadFacFourn = "DIRDONE";
            else if (rBtn_FacFourn_Suppression.Checked)
                GlobalSettings.actionAfterUploadFacFourn = "DELETE";
            else if (rBtn_FacFourn_TraiteeDate_Deplace.Checked)
            {
                if (Directory.Exists(tb_FacFourn_DeplacePath.Text))
                {
                    GlobalSettings.actionAfterUploadFacFourn = "MOVE";
                    GlobalSettings.folderAfterUploadFacFourn = tb_FacFourn_DeplacePath.Text;
                }
                else
                {
                    MessageBox.Show("Le chemin spécifié pour la gestion des factures après synchronisation n'est pas valide. Veuillez saisir un répertoire valide.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }
            #endregion

            #region Facture client 
            List<InfoFolder> infoFacClientFolders = new List<InfoFolder>();
            // Same row-to-InfoFolder conversion, applied to the client-invoice table.
            foreach (DataRow thisRow in tableFacClientFolders.Select())
            {
                InfoFolder info = new InfoFolder((string)thisRow["Name"], (string)thisRow["Path"], (int)thisRow["NbFiles"], (string)thisRow["Pattern"]);
                infoFacClientFolders.Add(info);
            }
            GlobalSettings.foldersFacClient = infoFacClientFolders;

            // Mirrors the supplier-invoice block for client invoices, with its own radios, path
            // box and error message.
            if (rBtn_FacClient_DirDone.Checked)
                GlobalSettings.actionAfterUploadFacClient = "DIRDONE";
            else if (rBtn_FacClient_Suppression.Checked)
                GlobalSettings.actionAfterUploadFacClient = "DELETE";
            else if (rBtn_FacClient_TraiteeDate_Deplace.Checked)
            {
                if (Directory.Exists(tb_FacClient_DeplacePath.Text))
                {
                    GlobalSettings.actionAfterUploadFacClient = "MOVE";
                    GlobalSettings.folderAfterUploadFacClient = tb_FacClient_DeplacePath.Text;
                }
                else
                {
                    MessageBox.Show("Le chemin spécifié pour la gestion des factures après synchronisation n'est pas valide. Veuillez saisir un répertoire valide.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }
            #endregion

            // Reached only after all the checks above have passed.
            GlobalSettings.UpdateConfigFile();
            return true;
        }

        /// <summary>
        /// Enables the move-folder controls exactly when this radio is checked and disables them
        /// when it is unchecked.
        /// </summary>
        private void radioButtonDeplacer_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton rbtn = ((RadioButton)sender);
            buttonSelectionDeplacement.Enabled = rbtn.Checked;
            textboxDossierDeplacement.Enabled = rbtn.Checked;
        }

        /// <summary>
        /// Disables the move-folder controls whatever raised the event.
        /// </summary>
        private void disableDeplacement(object sender, EventArgs e)
        {
            buttonSelectionDeplacement.Enabled = false;
            textboxDossierDeplacement.Enabled = false;
        }

        /// <summary>
        /// Counterparts of the move-folder toggles, for the supplier-invoice move path.
        /// </summary>
        private void enable_FacFourn_Deplacement(object sender, EventArgs e)
        {
            tb_FacFourn_DeplacePath.Enabled = true;
            btn_FacFourn_ParcourirDeplace.Enabled = true;
        }

        private void disable_FacFourn_Deplacement(object sender, EventArgs e)
        {
            tb_FacFourn_DeplacePath.Enabled = false;
            btn_FacFourn_ParcourirDeplace.Enabled = false;
        }

        /// <summary>
        /// Fills the move-folder box only on OK with a non-blank path. SaveSettings checks later
        /// that the directory exists.
        /// </summary>
        private void buttonSelectionDeplacement_Click(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    textboxDossierDeplacement.Text = fbd.SelectedPath;
                }
            }
        }

        private void buttonSelection_FacFourn_Deplacement_Click(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    tb_FacFourn_DeplacePath.Text = fbd.SelectedPath;
                }
            }
        }

        /// <summary>
        /// Column 4 is IconDelete. RowIndex &gt;= 0 skips the header row. Deleting through the
        /// DataRowView marks the table row deleted, which removes it from the grid and from
        /// Select() in SaveSettings.
        /// </summary>
        private void dataGridViewFoldersRetour_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == 4 && e.RowIndex >= 0)
            {
                ((System.Data.DataRowView)dataGridViewFoldersRetour.Rows[e.RowIndex].DataBoundItem).Delete();
            }
        }

        /// <summary>
        /// Column 5 is treated as the delete column here, the same index that CellMouseEnter labels
        /// "Supprimer le répertoire".
        /// </summary>
        private void dataGridViewFolder_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == 5 && e.RowIndex >= 0)
            {
                ((System.Data.DataRowView)dataGridViewFolder.Rows[e.RowIndex].DataBoundItem).Delete();
            }
        }

        /// <summary>
        /// Negative indices are header cells and are ignored. Columns 0 and 5 get a hand cursor and
        /// a tooltip; every other cell turns tooltips off so stale ones do not show.
        /// </summary>
        private void dataGridViewFolder_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex < 0 || e.RowIndex < 0)
            {
                return;
            }

            DataGridView grid = sender as DataGridView;

            if (e.ColumnIndex == 0 || e.ColumnIndex == 5)
            {
                grid.Cursor = System.Windows.Forms.Cursors.Hand;
                grid.ShowCellToolTips = true;
                grid.Rows[e.RowIndex].Cells[e.ColumnIndex].ToolTipText = e.ColumnIndex == 5 ? "Supprimer le répertoire" : "Visualiser le contenu du répertoire";
            }
            else
            {
                grid.Cursor = Cursors.Arrow;
                grid.ShowCellToolTips = false;
            }
        }

        /// <summary>
        /// Only shows or hides the panel. SaveSettings separately reads the grid only while this
        /// box is checked.
        /// </summary>
        private void checkBoxExtension_CheckedChanged(object sender, EventArgs e)
        {
            panelExtensions.Visible = checkBoxExtension.Checked;
        }

        private void checkBoxPattern_CheckedChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Same folder picker as SelectFolderToAdd, writing into the return-folder box.
        /// </summary>
        private void btnSelectFolderRetour_Click(object sender, EventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                DialogResult result = fbd.ShowDialog();

                if (result == DialogResult.OK && !string.IsNullOrWhiteSpace(fbd.SelectedPath))
                {
                    textBoxDossierRetour.Text = fbd.SelectedPath;
                    textBoxDossierRetour.ForeColor = Color.Black;
                }
            }
        }

        /// <summary>
        /// Uses the trimmed path for the existence check and for the new InfoFolderRetour, together
        /// with the type shown in the combo box.
        /// </summary>
        private void buttonAjouterDossierRetour_Click(object sender, EventArgs e)
        {
            string fichierPath = textBoxDossierRetour.Text.Trim();

            if (textBoxDossierRetour.Text.Length == 0)
            {
                MessageBox.Show("Veuillez sélectionner un répertoire", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (!Directory.Exists(fichierPath))
            {
                MessageBox.Show("Le chemin indiqué n'est pas valide", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            InfoFolderRetour infoFolderRetour = new InfoFolderRetour(fichierPath, comboBoxTypeFichierRetour.Text);
            // Values follow the table's column order (FolderName, FolderPath, FileType), which
            // SaveSettings reads by position.
            tableFoldersRetour.Rows.Add(infoFolderRetour.FolderName, infoFolderRetour.FolderPath, infoFolderRetour.TypeFichier);
            dataGridViewFoldersRetour.DataSource = tableFoldersRetour;
            dataGridViewFoldersRetour.Refresh();

            textBoxDossierRetour.Text = PLACEHOLDER_FOLDER_SELECTION;
            textBoxDossierRetour.ForeColor = Color.Gray;
        }

        /// <summary>
        /// The filter offers four script types; DefaultExt is used when a typed name has no
        /// extension.
        /// </summary>
        private void buttonSelectScript_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.DefaultExt = ".bat";
                dialog.Filter = "BATCH Files (*.bat)|*.bat|SHELL Files (*.sh)|*.sh|Power Shell Files (*.ps1)|*.ps1|VB Files (*.vbs)|*.vbs";

                if (dialog.ShowDialog() == DialogResult.OK) {
                    this.textBoxScriptPath.Text = dialog.FileName;
                }
            }
        }

        /// <summary>
        /// Keeps the path box and browse button usable only while the script option is checked.
        /// SaveSettings ignores the path otherwise.
        /// </summary>
        private void checkBoxScrpitToExecute_CheckedChanged(object sender, EventArgs e)
        {
            if (checkBoxScrpitToExecute.Checked)
            {
                textBoxScriptPath.Enabled = true;
                buttonSelectScript.Enabled = true;
            }
            else
            {
                textBoxScriptPath.Enabled = false;
                buttonSelectScript.Enabled = false;
            }
        }

        /// <summary>
        /// Puts the delete image into the "Suppression" cell of each new row. For example, RowIndex
        /// 3 with RowCount 2 covers rows 3 and 4. Exceptions are logged, not shown.
        /// </summary>
        private void dataGridViewExtension_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            try
            {
                if (e.RowIndex < 0) return;

                for (int i = e.RowIndex; i < e.RowIndex + e.RowCount; i++)
                {
                    DataGridViewCell supCell = ((DataGridView)sender).Rows[i].Cells["Suppression"];

                    if (supCell is DataGridViewImageCell)
                    {
                        supCell.Value = (global::LanteNo.Properties.Resources.delete_20);
                    }
                }
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
        }

        /// <summary>
        /// Checks the pending text through EditedFormattedValue, trimmed, because the cell value
        /// may not be committed yet. A non-empty value that fails regexExt gets ErrorText, which
        /// makes SaveSettings skip that row. An empty value clears the error.
        /// </summary>
        private void dataGridViewExtension_CellLeave(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.RowIndex < 0) return;

                DataGridViewCell extCell = ((DataGridView)sender).Rows[e.RowIndex].Cells["Extension"];

                string value = extCell.EditedFormattedValue != null ? extCell.EditedFormattedValue.ToString().Trim() : "";

                if (value.Length > 0 && !regexExt.IsMatch(value))
                {
                    extCell.ErrorText = "Extension (" + value + ") invalide";
                } 
                else
                {
                    extCell.ErrorText = null;
                }
            }
            catch(Exception ex)
            {
                MyLogger.Error(ex);
            }
        }

        /// <summary>
        /// A click in column 0 of a data row deletes the bound row. The upper-bound check guards
        /// against an index past the last row.
        /// </summary>
        private void dataGridViewExtension_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {

                if (e.ColumnIndex == 0 && e.RowIndex >= 0 && e.RowIndex < dataGridViewExtension.Rows.Count)
                {
                    ((System.Data.DataRowView)dataGridViewExtension.Rows[e.RowIndex].DataBoundItem).Delete();
                }
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
            }
        }


        /// <summary>
        /// Picks the rule from the column name, compared case-insensitively. PATH must be an
        /// existing directory. PATTERN may be empty but otherwise must match regexFilePattern.
        /// Setting e.Cancel keeps the user in the cell until the value is fixed.
        /// </summary>
        private void dataGridViewFolder_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            string path = dataGridViewFolder[e.ColumnIndex, e.RowIndex].Value as string;
            string input = e.FormattedValue as string;

            DataGridViewColumn column = dataGridViewFolder.Columns[e.ColumnIndex];
            string heading = column.HeaderText;
            string columnName = column.Name;

            string msg = "";
                       
            if (columnName.ToUpper().Equals("PATH"))
            {
                if (!Directory.Exists(e.FormattedValue.ToString()))
                {
                    msg = "Le répertoire indiqué (" + e.FormattedValue.ToString() + ") n'est pas valide.";
                    dataGridViewFolder.Rows[e.RowIndex].ErrorText = msg;
                    MessageBox.Show(msg, "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    e.Cancel = true;
                    return;
                }
            }
            else
            {
                if (columnName.ToUpper().Equals("PATTERN"))
                {
                    if (!String.IsNullOrEmpty(e.FormattedValue.ToString()) && !regexFilePattern.IsMatch(e.FormattedValue.ToString()))
                    {
                        msg = "Le modèle de fichier indiqué (" + e.FormattedValue.ToString() + ") n'est pas valide.";
                        dataGridViewFolder.Rows[e.RowIndex].ErrorText = msg;
                        MessageBox.Show(msg, "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        e.Cancel = true;
                    }
                }
            }
        }


        /// <summary>
        /// A blank entry is rejected first, then the untrimmed text must match regexExt. The
        /// extension is stored in lower case, so "TMP" is added as "tmp".
        /// </summary>
        private void buttonAddExt_Click(object sender, EventArgs e)
        {
            String ext = textBoxExtToAdd.Text;

            if (ext.Trim().Length == 0)
            {
                MessageBox.Show("Veuillez saisir une extension.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            if (ext.Length > 0 && !regexExt.IsMatch(ext))
            {
                MessageBox.Show("L'extension saisie (" + ext + ") n'est pas valide.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // Assumes the grid is bound to a DataTable; the cast throws otherwise.
            DataTable dt = (DataTable)this.dataGridViewExtension.DataSource;
            dt.Rows.Add(textBoxExtToAdd.Text.ToLower());
            dataGridViewExtension.DataSource = dt;

            textBoxExtToAdd.ForeColor = Color.Gray;
            textBoxExtToAdd.Text = PLACEHOLDER_EXT_SELECTION;
        }

        /// <summary>
        /// Stricter than CellLeave: an empty extension is also rejected here, and the edit is
        /// cancelled.
        /// </summary>
        private void dataGridViewExtension_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            DataGridViewColumn column = dataGridViewExtension.Columns[e.ColumnIndex];
            string heading = column.HeaderText;
            string columnName = column.Name;
            string msg = "";

            if (columnName.ToUpper().Equals("EXTENSION"))
            {
                if (e.FormattedValue.ToString().Trim().Length == 0 || !regexExt.IsMatch(e.FormattedValue.ToString()))
                {
                    msg = "L'extension saisie (" + e.FormattedValue.ToString() + ") n'est pas valide.";
                    dataGridViewExtension.Rows[e.RowIndex].ErrorText = msg;
                    MessageBox.Show(msg, "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Refuses to install without a configured server URL, and does nothing but inform when
        /// ServiceLanteNo already exists. A failure to launch the installer, such as a missing
        /// executable, is logged and reported.
        /// </summary>
        private void buttonInstallService_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
            {
                MessageBox.Show("Avant d'installer le service, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            MyLogger.Info("Executing service installer...", false);

            if (Utils.DoesServiceExist("ServiceLanteNo", null))
            {
                MyLogger.Info("The service is already installed", false);
                MessageBox.Show("Le service LanteNo a déjà été installé.", "LanteNo", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            try
            {
                Process.Start("LanteNoServiceInstaller.exe");
            }
            catch (Exception ex)
            {
                MyLogger.Error(ex);
                MessageBox.Show("Une erreur s'est produite : " + ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }            
        }

        /// <summary>
        /// Returns null when no resource has that name; a resource that is not a byte array makes
        /// the cast throw.
        /// </summary>
        static byte[] FindResourceByName(string objectName)
        {
            return (byte[])Properties.Resources.ResourceManager.GetObject(objectName);
        }

        /// <summary>
        /// Builds the parameters for the "ALLER" task: the period in minutes, the start time and
        /// the selected days. They go through VerifyParametres before installation.
        /// </summary>
        private void buttonInstallTaskAller_Click(object sender, EventArgs e)
        {

            string TYPE_TACHE = "ALLER";

            if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
            {
                MessageBox.Show("Avant de créer une tâche planifiée, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            
            MyLogger.Info("Executing task scheduler installer (" + TYPE_TACHE + ")...", false);               

            // Upper-casing makes the match case-insensitive, so "6 heures" gives 360. Any text not
            // listed keeps the default of 60 minutes.
            string valuePeriode = comboBoxPeriodicite.SelectedItem.ToString().ToUpper();
            int minute = 60;
            switch (valuePeriode) {
                case "1 MINUTE":
                    minute = 1;
                    break;
                case "5 MINUTES":
                    minute = 5;
                    break;
                case "30 MINUTES":
                    minute = 30;
                    break;
                case "1 HEURE":
                    minute = 60;
                    break;
                case "6 HEURES":
                    minute = 360;
                    break;
                case "12 HEURES":
                    minute = 720;
                    break;
                case "24 HEURES":
                    minute = 1440;
                    break;
            }

            string heureDemarrage = timePickerAller.Text;

            // Seven characters, Monday first, with "1" for each checked day. Monday, Wednesday and
            // Friday give "1010100".
            string days = "";
            days += cbLundiAller.Checked ? "1" : "0";
            days += cbMardiAller.Checked ? "1" : "0";
            days += cbMercrediAller.Checked ? "1" : "0";
            days += cbJeudiAller.Checked ? "1" : "0";
            days += cbVendrediAller.Checked ? "1" : "0";
            days += cbSamediAller.Checked ? "1" : "0";
            days += cbDimancheAller.Checked ? "1" : "0";

            MyLogger.Info("HEURE (ALLER): " + heureDemarrage, false);
            MyLogger.Info("JOURS : " + days + " (Lundi, Mardi...)", false);
                       
            ParametersTaskInstaller parameters = new ParametersTaskInstaller(TYPE_TACHE, days, heureDemarrage, minute);

            // The labels update only when installation reports success. A failed installation
            // shows nothing from this method, while failed verification shows a warning. The
            // registration time shown uses local time.
            if (VerifyParametres(parameters))
            {
                if (InstallationTachePlanifiee(parameters))
                {
                    showTaskAller.Visible = true;
                    labelCreationTaskAller.Visible = true;
                    labelCreationTaskAller.Text = "Tâche enregistrée le : " + DateTime.Now.ToString();
                    infoLastRunTaskAller.Visible = true;
                    infoLastRunTaskAller.Text = "Dernière exécution : -";
                }
            }
            else
                MessageBox.Show("Veuillez vérifier vos paramètres.", "paramètres invalides", MessageBoxButtons.OK, MessageBoxIcon.Warning);            
        }

        /// <summary>
        /// Same flow as the ALLER task, but with its own day checkboxes and time picker, and a
        /// period of 0 minutes, since no periodicity is read for this task.
        /// </summary>
        private void buttonInstallTaskRetour_Click(object sender, EventArgs e)
        {
            string TYPE_TACHE = "RETOUR";
                        
            if (string.IsNullOrEmpty(GlobalSettings.UrlServerSeo))
            {
                MessageBox.Show("Avant de créer une tâche planifiée, veuillez vous connecter sur la plateforme web et, dans le module Paramétrage > Général, créer un appairage.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            MyLogger.Info("Executing task scheduler installer (" + TYPE_TACHE + ")...", false);

            string heureDemarrage = timePickerTache.Text;

            string days = "";
            days += cbLundi.Checked ? "1" : "0";
            days += cbMardi.Checked ? "1" : "0";
            days += cbMercredi.Checked ? "1" : "0";
            days += cbJeudi.Checked ? "1" : "0";
            days += cbVendredi.Checked ? "1" : "0";
            days += cbSamedi.Checked ? "1" : "0";
            days += cbDimanche.Checked ? "1" : "0";

            MyLogger.Info("HEURE (RETOUR): " + heureDemarrage, false);
            MyLogger.Info("JOURS : " + days + " (Lundi, Mardi...)", false);

            ParametersTaskInstaller parameters = new ParametersTaskInstaller(TYPE_TACHE, days, heureDemarrage, 0);

            if (VerifyParametres(parameters))
            {
                if (InstallationTachePlanifiee(parameters))
                {
                    showTaskRetour.Visible = true;
                    labelCreationTaskRetour.Visible = true;
                    labelCreationTaskRetour.Text = "Tâche enregistrée le : " + DateTime.Now.ToString();
                    infoLastRunTaskRetour.Visible = true;
                    infoLastRunTaskRetour.Text = "Dernière exécution : -";
                }
            }
            else
                MessageBox.Show("Veuillez vérifier vos paramètres.", "paramètres invalides", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
    }
}
