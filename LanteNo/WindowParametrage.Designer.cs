using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace LanteNo
{
    public partial class WindowParametrage : System.Windows.Forms.Form
    {
        /// <summary>
        /// Variable nécessaire au concepteur.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        protected override void OnClosed(System.EventArgs e)
        {
            // Synchronise toutes les information du datagridview avec la liste de folders !
            foreach (DataRow row in tableFoldersAller.Rows)
            {

                folders.Add(new LanteNoDll.Models.InfoFolder((string)row[0], (string)row[1], (int)row[2], "*.*"));
            }
            base.OnClosed(e);

        }

        public const string PLACEHOLDER_FOLDER_SELECTION = "Sélectionner un répertoire";
        public const string PLACEHOLDER_EXT_SELECTION = "Extension à exclure";
        private bool isTaskSensRetourExist;
        private bool isTaskSensAllerExist;
        private bool isTaskFactureFournisseurExist;
        private bool isTaskFactureClientExist;

        private DataTable tableFoldersAller;
        private DataTable tableFoldersRetour;
        private DataTable tableFacFournFolders;
        private DataTable tableFacClientFolders;

        public List<LanteNoDll.Models.InfoFolder> folders;
        public List<LanteNoDll.Models.InfoFolder> facfournFolders;
        public List<LanteNoDll.Models.InfoFolder> facclientFolders;
        public List<LanteNoDll.Models.InfoFolderRetour> foldersRetour;

        /*
         * Methodes qui servent a l'affichage de l'interface graphique
         */
        /// <summary>
        /// Supprime le placeholder dans la textbox
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RemoveText(object sender, System.EventArgs e)
        {
            TextBox senderBox = (TextBox)sender;

            if (senderBox.Text.Equals(senderBox.Name.Equals("textBoxExtToAdd") ? PLACEHOLDER_EXT_SELECTION : PLACEHOLDER_FOLDER_SELECTION))
            {
                senderBox.Text = "";
                senderBox.ForeColor = System.Drawing.Color.Black;
            }
        }


        /// <summary>
        /// Remet si besoin le placeholder dans la textbox (si cette dernier est vide)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AddText(object sender, System.EventArgs e)
        {
            TextBox senderBox = (TextBox)sender;

            if (string.IsNullOrWhiteSpace(senderBox.Text))
            {
                senderBox.ForeColor = System.Drawing.Color.Gray;
                senderBox.Text = senderBox.Name.Equals("textBoxExtToAdd") ? PLACEHOLDER_EXT_SELECTION : PLACEHOLDER_FOLDER_SELECTION;
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabControlParametrage = new System.Windows.Forms.TabControl();
            this.buttonEnregistrer = new System.Windows.Forms.Button();
            this.buttonAnnuler = new System.Windows.Forms.Button();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.tabPage9 = new System.Windows.Forms.TabPage();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.textBoxFolderToAdd = new System.Windows.Forms.TextBox();
            this.buttonSelectFolderToAdd = new System.Windows.Forms.Button();
            this.buttonAddFolder = new System.Windows.Forms.Button();
            this.dataGridViewFolder = new System.Windows.Forms.DataGridView();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radioButtonDateBak = new System.Windows.Forms.RadioButton();
            this.radioButtonSuppression = new System.Windows.Forms.RadioButton();
            this.radioButtonDeplacer = new System.Windows.Forms.RadioButton();
            this.textboxDossierDeplacement = new System.Windows.Forms.TextBox();
            this.buttonSelectionDeplacement = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.checkBoxExtension = new System.Windows.Forms.CheckBox();
            this.pictureBoxExtension = new System.Windows.Forms.PictureBox();
            this.labelExtensionsToExclude = new System.Windows.Forms.Label();
            this.panelExtensions = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.textBoxExtToAdd = new System.Windows.Forms.TextBox();
            this.buttonAddExt = new System.Windows.Forms.Button();
            this.dataGridViewExtension = new System.Windows.Forms.DataGridView();
            this.Suppression = new System.Windows.Forms.DataGridViewImageColumn();
            this.Extension = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.comboBoxTypeFichierRetour = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBoxDossierRetour = new System.Windows.Forms.TextBox();
            this.btnSelectFolderRetour = new System.Windows.Forms.Button();
            this.btnDossierRetour = new System.Windows.Forms.Button();
            this.dataGridViewFoldersRetour = new System.Windows.Forms.DataGridView();
            this.groupBox8 = new System.Windows.Forms.GroupBox();
            this.checkBoxScrpitToExecute = new System.Windows.Forms.CheckBox();
            this.textBoxScriptPath = new System.Windows.Forms.TextBox();
            this.buttonSelectScript = new System.Windows.Forms.Button();
            this.cbLancePostTeletrans = new System.Windows.Forms.CheckBox();
            this.buttonParametrerScriptPostTeletran = new System.Windows.Forms.Button();
            this.label15 = new System.Windows.Forms.Label();
            this.labelVideoDemo = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.label10 = new System.Windows.Forms.Label();
            this.labelAppaiarageUrl = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.labelAppaiarageMail = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.labelAppaiarageDateCreation = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.buttonInstallService = new System.Windows.Forms.Button();
            this.groupBox7 = new System.Windows.Forms.GroupBox();
            this.label6 = new System.Windows.Forms.Label();
            this.comboBoxPeriodicite = new System.Windows.Forms.ComboBox();
            this.cbLundiAller = new System.Windows.Forms.CheckBox();
            this.cbMardiAller = new System.Windows.Forms.CheckBox();
            this.cbMercrediAller = new System.Windows.Forms.CheckBox();
            this.cbJeudiAller = new System.Windows.Forms.CheckBox();
            this.cbVendrediAller = new System.Windows.Forms.CheckBox();
            this.cbSamediAller = new System.Windows.Forms.CheckBox();
            this.cbDimancheAller = new System.Windows.Forms.CheckBox();
            this.label7 = new System.Windows.Forms.Label();
            this.timePickerAller = new System.Windows.Forms.DateTimePicker();
            this.addTaskAller = new System.Windows.Forms.Button();
            this.showTaskAller = new System.Windows.Forms.Button();
            this.panelFichiersAllee = new System.Windows.Forms.Panel();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.labelCreationTaskAller = new System.Windows.Forms.Label();
            this.infoLastRunTaskAller = new System.Windows.Forms.Label();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.cbLundi = new System.Windows.Forms.CheckBox();
            this.cbMardi = new System.Windows.Forms.CheckBox();
            this.cbMercredi = new System.Windows.Forms.CheckBox();
            this.cbJeudi = new System.Windows.Forms.CheckBox();
            this.cbVendredi = new System.Windows.Forms.CheckBox();
            this.cbSamedi = new System.Windows.Forms.CheckBox();
            this.cbDimanche = new System.Windows.Forms.CheckBox();
            this.label13 = new System.Windows.Forms.Label();
            this.timePickerTache = new System.Windows.Forms.DateTimePicker();
            this.buttonAddTaskRetour = new System.Windows.Forms.Button();
            this.showTaskRetour = new System.Windows.Forms.Button();
            this.panelFichiersRetour = new System.Windows.Forms.Panel();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.labelCreationTaskRetour = new System.Windows.Forms.Label();
            this.infoLastRunTaskRetour = new System.Windows.Forms.Label();
            this.tabControlFactures = new System.Windows.Forms.TabControl();
            this.tabPage7 = new System.Windows.Forms.TabPage();
            this.groupBoxFacFourn = new System.Windows.Forms.GroupBox();
            this.tb_FacFourn_FolderPath = new System.Windows.Forms.TextBox();
            this.btn__FacFourn_ParcourirFolder = new System.Windows.Forms.Button();
            this.btn_FacFourn_AddFolder = new System.Windows.Forms.Button();
            this.dataGridView_FacFourn_Folders = new System.Windows.Forms.DataGridView();
            this.groupBox10 = new System.Windows.Forms.GroupBox();
            this.rBtn_FacFourn_DirDone = new System.Windows.Forms.RadioButton();
            this.rBtn_FacFourn_Suppression = new System.Windows.Forms.RadioButton();
            this.rBtn_FacFourn_TraiteeDate_Deplace = new System.Windows.Forms.RadioButton();
            this.tb_FacFourn_DeplacePath = new System.Windows.Forms.TextBox();
            this.btn_FacFourn_ParcourirDeplace = new System.Windows.Forms.Button();
            this.groupBox11 = new System.Windows.Forms.GroupBox();
            this.label20 = new System.Windows.Forms.Label();
            this.comboBoxPeriodicite_FacFourn = new System.Windows.Forms.ComboBox();
            this.cbLundi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbMardi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbMercredi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbJeudi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbVendredi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbSamedi_FacFourn = new System.Windows.Forms.CheckBox();
            this.cbDimanche_FacFourn = new System.Windows.Forms.CheckBox();
            this.label19 = new System.Windows.Forms.Label();
            this.dtPicker_Tache_FacFourn = new System.Windows.Forms.DateTimePicker();
            this.buttonInstallTaskFacFourn = new System.Windows.Forms.Button();
            this.btnShowTask_FacFourn = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pictureBox4 = new System.Windows.Forms.PictureBox();
            this.lblCreation_Tache_FacFourn = new System.Windows.Forms.Label();
            this.lblLastRun_Tache_FacFourn = new System.Windows.Forms.Label();
            this.tabPage10 = new System.Windows.Forms.TabPage();
            this.groupBoxFacClient = new System.Windows.Forms.GroupBox();
            this.tb_FacClient_FolderPath = new System.Windows.Forms.TextBox();
            this.btn__FacClient_ParcourirFolder = new System.Windows.Forms.Button();
            this.btn_FacClient_AddFolder = new System.Windows.Forms.Button();
            this.dataGridView_FacClient_Folders = new System.Windows.Forms.DataGridView();
            this.groupBox13 = new System.Windows.Forms.GroupBox();
            this.rBtn_FacClient_DirDone = new System.Windows.Forms.RadioButton();
            this.rBtn_FacClient_Suppression = new System.Windows.Forms.RadioButton();
            this.rBtn_FacClient_TraiteeDate_Deplace = new System.Windows.Forms.RadioButton();
            this.tb_FacClient_DeplacePath = new System.Windows.Forms.TextBox();
            this.btn_FacClient_ParcourirDeplace = new System.Windows.Forms.Button();
            this.groupBox12 = new System.Windows.Forms.GroupBox();
            this.label21 = new System.Windows.Forms.Label();
            this.comboBoxPeriodicite_FacClient = new System.Windows.Forms.ComboBox();
            this.cbLundi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbMardi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbMercredi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbJeudi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbVendredi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbSamedi_FacClient = new System.Windows.Forms.CheckBox();
            this.cbDimanche_FacClient = new System.Windows.Forms.CheckBox();
            this.label18 = new System.Windows.Forms.Label();
            this.dtPicker_Tache_FacClient = new System.Windows.Forms.DateTimePicker();
            this.buttonInstallTaskFacClient = new System.Windows.Forms.Button();
            this.btnShowTask_FacClient = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pictureBox5 = new System.Windows.Forms.PictureBox();
            this.lblCreation_Tache_FacClient = new System.Windows.Forms.Label();
            this.lblLastRun_Tache_FacClient = new System.Windows.Forms.Label();
            this.groupBox9 = new System.Windows.Forms.GroupBox();
            this.label4 = new System.Windows.Forms.Label();
            this.rbFichierConf_Multiple = new System.Windows.Forms.RadioButton();
            this.rbFichierConf_Public = new System.Windows.Forms.RadioButton();
            this.label5 = new System.Windows.Forms.Label();
            this.txtCheminConfigFile = new System.Windows.Forms.TextBox();
            this.buttonOuvrirConfigFile = new System.Windows.Forms.Button();
            this.tabPage8 = new System.Windows.Forms.TabPage();
            this.toolTipPattern = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipExtension = new System.Windows.Forms.ToolTip(this.components);
            this.toolTipRenommageEtDeplacement = new System.Windows.Forms.ToolTip(this.components);
            this.tabControlParametrage.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.tabPage5.SuspendLayout();
            this.tabPage6.SuspendLayout();
            this.tabPage9.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.panelExtensions.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox8.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.groupBox7.SuspendLayout();
            this.panelFichiersAllee.SuspendLayout();
            this.groupBox6.SuspendLayout();
            this.panelFichiersRetour.SuspendLayout();
            this.tabControlFactures.SuspendLayout();
            this.tabPage7.SuspendLayout();
            this.groupBoxFacFourn.SuspendLayout();
            this.groupBox10.SuspendLayout();
            this.groupBox11.SuspendLayout();
            this.panel2.SuspendLayout();
            this.tabPage10.SuspendLayout();
            this.groupBoxFacClient.SuspendLayout();
            this.groupBox13.SuspendLayout();
            this.groupBox12.SuspendLayout();
            this.panel1.SuspendLayout();
            this.groupBox9.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFolder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxExtension)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewExtension)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFoldersRetour)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_FacFourn_Folders)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_FacClient_Folders)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControlParametrage
            // 
            this.tabControlParametrage.Controls.Add(this.tabPage1);
            this.tabControlParametrage.Controls.Add(this.tabPage2);
            this.tabControlParametrage.Controls.Add(this.tabPage3);
            this.tabControlParametrage.Controls.Add(this.tabPage4);
            this.tabControlParametrage.Controls.Add(this.tabPage5);
            this.tabControlParametrage.Controls.Add(this.tabPage6);
            this.tabControlParametrage.Controls.Add(this.tabPage9);
            this.tabControlParametrage.Location = new System.Drawing.Point(12, 12);
            this.tabControlParametrage.Name = "tabControlParametrage";
            this.tabControlParametrage.Size = new System.Drawing.Size(776, 520);
            this.tabControlParametrage.TabIndex = 0;
            this.tabControlParametrage.SelectedIndexChanged += new System.EventHandler(this.tabControlParametrage_SelectedIndexChanged);
            // 
            // buttonEnregistrer
            // 
            this.buttonEnregistrer.Location = new System.Drawing.Point(602, 541);
            this.buttonEnregistrer.Name = "buttonEnregistrer";
            this.buttonEnregistrer.Size = new System.Drawing.Size(90, 25);
            this.buttonEnregistrer.TabIndex = 1;
            this.buttonEnregistrer.Text = "Enregistrer";
            this.buttonEnregistrer.UseVisualStyleBackColor = true;
            this.buttonEnregistrer.Click += new System.EventHandler(this.EnregisterParametrage);
            // 
            // buttonAnnuler
            // 
            this.buttonAnnuler.Location = new System.Drawing.Point(698, 541);
            this.buttonAnnuler.Name = "buttonAnnuler";
            this.buttonAnnuler.Size = new System.Drawing.Size(90, 25);
            this.buttonAnnuler.TabIndex = 2;
            this.buttonAnnuler.Text = "Annuler";
            this.buttonAnnuler.UseVisualStyleBackColor = true;
            this.buttonAnnuler.Click += new System.EventHandler(this.ClearAndClose);
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Controls.Add(this.groupBox2);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(768, 494);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Fichiers sens aller";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.groupBox3);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(768, 494);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Options avancées";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.groupBox8);
            this.tabPage3.Controls.Add(this.groupBox4);
            this.tabPage3.Location = new System.Drawing.Point(4, 22);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage3.Size = new System.Drawing.Size(768, 494);
            this.tabPage3.TabIndex = 2;
            this.tabPage3.Text = "Fichiers sens retour";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // tabPage4
            // 
            this.tabPage4.Controls.Add(this.groupBox5);
            this.tabPage4.Controls.Add(this.label14);
            this.tabPage4.Location = new System.Drawing.Point(4, 22);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage4.Size = new System.Drawing.Size(768, 494);
            this.tabPage4.TabIndex = 3;
            this.tabPage4.Text = "Détails appairage";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // tabPage5
            // 
            this.tabPage5.Controls.Add(this.groupBox6);
            this.tabPage5.Controls.Add(this.groupBox7);
            this.tabPage5.Location = new System.Drawing.Point(4, 22);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage5.Size = new System.Drawing.Size(768, 494);
            this.tabPage5.TabIndex = 4;
            this.tabPage5.Text = "Tâches planifiées";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // tabPage6
            // 
            this.tabPage6.Controls.Add(this.tabControlFactures);
            this.tabPage6.Location = new System.Drawing.Point(4, 22);
            this.tabPage6.Name = "tabPage6";
            this.tabPage6.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage6.Size = new System.Drawing.Size(768, 494);
            this.tabPage6.TabIndex = 5;
            this.tabPage6.Text = "Facture";
            this.tabPage6.UseVisualStyleBackColor = true;
            // 
            // tabPage9
            // 
            this.tabPage9.Controls.Add(this.groupBox9);
            this.tabPage9.Location = new System.Drawing.Point(4, 22);
            this.tabPage9.Name = "tabPage9";
            this.tabPage9.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage9.Size = new System.Drawing.Size(768, 494);
            this.tabPage9.TabIndex = 6;
            this.tabPage9.Text = "Fichier de configuration";
            this.tabPage9.UseVisualStyleBackColor = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.dataGridViewFolder);
            this.groupBox2.Controls.Add(this.buttonAddFolder);
            this.groupBox2.Controls.Add(this.buttonSelectFolderToAdd);
            this.groupBox2.Controls.Add(this.textBoxFolderToAdd);
            this.groupBox2.Location = new System.Drawing.Point(6, 6);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(756, 330);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.Text = "Répertoires à synchroniser (sens aller)";
            // 
            // textBoxFolderToAdd
            // 
            this.textBoxFolderToAdd.Location = new System.Drawing.Point(15, 25);
            this.textBoxFolderToAdd.Name = "textBoxFolderToAdd";
            this.textBoxFolderToAdd.Size = new System.Drawing.Size(520, 20);
            this.textBoxFolderToAdd.TabIndex = 0;
            this.textBoxFolderToAdd.Enter += new System.EventHandler(this.RemoveText);
            this.textBoxFolderToAdd.Leave += new System.EventHandler(this.AddText);
            // 
            // buttonSelectFolderToAdd
            // 
            this.buttonSelectFolderToAdd.Location = new System.Drawing.Point(541, 23);
            this.buttonSelectFolderToAdd.Name = "buttonSelectFolderToAdd";
            this.buttonSelectFolderToAdd.Size = new System.Drawing.Size(95, 23);
            this.buttonSelectFolderToAdd.TabIndex = 1;
            this.buttonSelectFolderToAdd.Text = "Parcourir...";
            this.buttonSelectFolderToAdd.UseVisualStyleBackColor = true;
            this.buttonSelectFolderToAdd.Click += new System.EventHandler(this.SelectFolderToAdd);
            // 
            // buttonAddFolder
            // 
            this.buttonAddFolder.Location = new System.Drawing.Point(642, 23);
            this.buttonAddFolder.Name = "buttonAddFolder";
            this.buttonAddFolder.Size = new System.Drawing.Size(100, 23);
            this.buttonAddFolder.TabIndex = 2;
            this.buttonAddFolder.Text = "Ajouter";
            this.buttonAddFolder.UseVisualStyleBackColor = true;
            this.buttonAddFolder.Click += new System.EventHandler(this.AddFolder);
            // 
            // dataGridViewFolder
            // 
            this.dataGridViewFolder.AllowUserToAddRows = false;
            this.dataGridViewFolder.AllowUserToResizeRows = false;
            this.dataGridViewFolder.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridViewFolder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewFolder.Location = new System.Drawing.Point(15, 55);
            this.dataGridViewFolder.Name = "dataGridViewFolder";
            this.dataGridViewFolder.Size = new System.Drawing.Size(727, 260);
            this.dataGridViewFolder.TabIndex = 3;
            this.dataGridViewFolder.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFolder_CellClick);
            this.dataGridViewFolder.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFolder_CellMouseEnter);
            this.dataGridViewFolder.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dataGridViewFolder_CellValidating);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.buttonSelectionDeplacement);
            this.groupBox1.Controls.Add(this.textboxDossierDeplacement);
            this.groupBox1.Controls.Add(this.radioButtonDeplacer);
            this.groupBox1.Controls.Add(this.radioButtonSuppression);
            this.groupBox1.Controls.Add(this.radioButtonDateBak);
            this.groupBox1.Location = new System.Drawing.Point(6, 342);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(756, 140);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.Text = "Action après l'envoi des fichiers";
            // 
            // radioButtonDateBak
            // 
            this.radioButtonDateBak.AutoSize = true;
            this.radioButtonDateBak.Checked = true;
            this.radioButtonDateBak.Location = new System.Drawing.Point(15, 25);
            this.radioButtonDateBak.Name = "radioButtonDateBak";
            this.radioButtonDateBak.TabIndex = 0;
            this.radioButtonDateBak.TabStop = true;
            this.radioButtonDateBak.Text = "Horodater et renommer les fichiers en .bak";
            this.radioButtonDateBak.UseVisualStyleBackColor = true;
            this.radioButtonDateBak.CheckedChanged += new System.EventHandler(this.disableDeplacement);
            // 
            // radioButtonSuppression
            // 
            this.radioButtonSuppression.AutoSize = true;
            this.radioButtonSuppression.Location = new System.Drawing.Point(15, 50);
            this.radioButtonSuppression.Name = "radioButtonSuppression";
            this.radioButtonSuppression.TabIndex = 1;
            this.radioButtonSuppression.TabStop = true;
            this.radioButtonSuppression.Text = "Supprimer les fichiers";
            this.radioButtonSuppression.UseVisualStyleBackColor = true;
            this.radioButtonSuppression.CheckedChanged += new System.EventHandler(this.disableDeplacement);
            // 
            // radioButtonDeplacer
            // 
            this.radioButtonDeplacer.AutoSize = true;
            this.radioButtonDeplacer.Location = new System.Drawing.Point(15, 75);
            this.radioButtonDeplacer.Name = "radioButtonDeplacer";
            this.radioButtonDeplacer.TabIndex = 2;
            this.radioButtonDeplacer.TabStop = true;
            this.radioButtonDeplacer.Text = "Horodater, renommer en .bak et déplacer les fichiers dans :";
            this.radioButtonDeplacer.UseVisualStyleBackColor = true;
            this.radioButtonDeplacer.CheckedChanged += new System.EventHandler(this.radioButtonDeplacer_CheckedChanged);
            // 
            // textboxDossierDeplacement
            // 
            this.textboxDossierDeplacement.Enabled = false;
            this.textboxDossierDeplacement.Location = new System.Drawing.Point(35, 100);
            this.textboxDossierDeplacement.Name = "textboxDossierDeplacement";
            this.textboxDossierDeplacement.Size = new System.Drawing.Size(500, 20);
            this.textboxDossierDeplacement.TabIndex = 3;
            // 
            // buttonSelectionDeplacement
            // 
            this.buttonSelectionDeplacement.Enabled = false;
            this.buttonSelectionDeplacement.Location = new System.Drawing.Point(541, 98);
            this.buttonSelectionDeplacement.Name = "buttonSelectionDeplacement";
            this.buttonSelectionDeplacement.Size = new System.Drawing.Size(95, 23);
            this.buttonSelectionDeplacement.TabIndex = 4;
            this.buttonSelectionDeplacement.Text = "Parcourir...";
            this.buttonSelectionDeplacement.UseVisualStyleBackColor = true;
            this.buttonSelectionDeplacement.Click += new System.EventHandler(this.buttonSelectionDeplacement_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.panelExtensions);
            this.groupBox3.Controls.Add(this.labelExtensionsToExclude);
            this.groupBox3.Controls.Add(this.pictureBoxExtension);
            this.groupBox3.Controls.Add(this.checkBoxExtension);
            this.groupBox3.Location = new System.Drawing.Point(6, 6);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(756, 476);
            this.groupBox3.TabIndex = 0;
            this.groupBox3.Text = "Extensions exclues";
            // 
            // checkBoxExtension
            // 
            this.checkBoxExtension.AutoSize = true;
            this.checkBoxExtension.Location = new System.Drawing.Point(15, 25);
            this.checkBoxExtension.Name = "checkBoxExtension";
            this.checkBoxExtension.TabIndex = 0;
            this.checkBoxExtension.Text = "Exclure des fichiers selon leur extension";
            this.checkBoxExtension.UseVisualStyleBackColor = true;
            this.checkBoxExtension.CheckedChanged += new System.EventHandler(this.checkBoxExtension_CheckedChanged);
            // 
            // pictureBoxExtension
            // 
            this.pictureBoxExtension.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.pictureBoxExtension.Location = new System.Drawing.Point(255, 24);
            this.pictureBoxExtension.Name = "pictureBoxExtension";
            this.pictureBoxExtension.Size = new System.Drawing.Size(18, 18);
            this.pictureBoxExtension.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBoxExtension.TabIndex = 1;
            this.pictureBoxExtension.TabStop = false;
            // 
            // labelExtensionsToExclude
            // 
            this.labelExtensionsToExclude.Location = new System.Drawing.Point(15, 52);
            this.labelExtensionsToExclude.Name = "labelExtensionsToExclude";
            this.labelExtensionsToExclude.Size = new System.Drawing.Size(727, 20);
            this.labelExtensionsToExclude.TabIndex = 2;
            this.labelExtensionsToExclude.Text = "";
            // 
            // panelExtensions
            // 
            this.panelExtensions.Controls.Add(this.dataGridViewExtension);
            this.panelExtensions.Controls.Add(this.buttonAddExt);
            this.panelExtensions.Controls.Add(this.textBoxExtToAdd);
            this.panelExtensions.Controls.Add(this.label2);
            this.panelExtensions.Location = new System.Drawing.Point(15, 78);
            this.panelExtensions.Name = "panelExtensions";
            this.panelExtensions.Size = new System.Drawing.Size(727, 385);
            this.panelExtensions.TabIndex = 3;
            this.panelExtensions.Visible = false;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(0, 6);
            this.label2.Name = "label2";
            this.label2.TabIndex = 0;
            this.label2.Text = "Extension :";
            // 
            // textBoxExtToAdd
            // 
            this.textBoxExtToAdd.Location = new System.Drawing.Point(75, 3);
            this.textBoxExtToAdd.Name = "textBoxExtToAdd";
            this.textBoxExtToAdd.Size = new System.Drawing.Size(200, 20);
            this.textBoxExtToAdd.TabIndex = 1;
            this.textBoxExtToAdd.Enter += new System.EventHandler(this.RemoveText);
            this.textBoxExtToAdd.Leave += new System.EventHandler(this.AddText);
            // 
            // buttonAddExt
            // 
            this.buttonAddExt.Location = new System.Drawing.Point(281, 1);
            this.buttonAddExt.Name = "buttonAddExt";
            this.buttonAddExt.Size = new System.Drawing.Size(95, 23);
            this.buttonAddExt.TabIndex = 2;
            this.buttonAddExt.Text = "Ajouter";
            this.buttonAddExt.UseVisualStyleBackColor = true;
            this.buttonAddExt.Click += new System.EventHandler(this.buttonAddExt_Click);
            // 
            // dataGridViewExtension
            // 
            this.dataGridViewExtension.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Suppression,
            this.Extension});
            this.dataGridViewExtension.AllowUserToAddRows = false;
            this.dataGridViewExtension.AllowUserToResizeRows = false;
            this.dataGridViewExtension.AutoGenerateColumns = false;
            this.dataGridViewExtension.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridViewExtension.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewExtension.Location = new System.Drawing.Point(0, 35);
            this.dataGridViewExtension.Name = "dataGridViewExtension";
            this.dataGridViewExtension.Size = new System.Drawing.Size(376, 340);
            this.dataGridViewExtension.TabIndex = 3;
            this.dataGridViewExtension.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewExtension_CellClick);
            this.dataGridViewExtension.CellLeave += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewExtension_CellLeave);
            this.dataGridViewExtension.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dataGridViewExtension_CellValidating);
            this.dataGridViewExtension.RowsAdded += new System.Windows.Forms.DataGridViewRowsAddedEventHandler(this.dataGridViewExtension_RowsAdded);
            // 
            // Suppression
            // 
            this.Suppression.HeaderText = "";
            this.Suppression.Name = "Suppression";
            this.Suppression.ToolTipText = "Supprimer l'extension";
            this.Suppression.Width = 30;
            // 
            // Extension
            // 
            this.Extension.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Extension.DataPropertyName = "Ext";
            this.Extension.HeaderText = "Extension";
            this.Extension.Name = "Extension";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.dataGridViewFoldersRetour);
            this.groupBox4.Controls.Add(this.btnDossierRetour);
            this.groupBox4.Controls.Add(this.btnSelectFolderRetour);
            this.groupBox4.Controls.Add(this.textBoxDossierRetour);
            this.groupBox4.Controls.Add(this.label3);
            this.groupBox4.Controls.Add(this.comboBoxTypeFichierRetour);
            this.groupBox4.Controls.Add(this.label1);
            this.groupBox4.Location = new System.Drawing.Point(6, 6);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(756, 300);
            this.groupBox4.TabIndex = 0;
            this.groupBox4.Text = "Répertoires de dépôt des fichiers retour";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(15, 28);
            this.label1.Name = "label1";
            this.label1.TabIndex = 0;
            this.label1.Text = "Type de fichier :";
            // 
            // comboBoxTypeFichierRetour
            // 
            this.comboBoxTypeFichierRetour.Items.AddRange(new object[] {
            "Tous les fichiers",
            "Extraits (relevés) de compte",
            "Impayés de prélèvement",
            "Impayés de LCR"});
            this.comboBoxTypeFichierRetour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTypeFichierRetour.FormattingEnabled = true;
            this.comboBoxTypeFichierRetour.Location = new System.Drawing.Point(120, 25);
            this.comboBoxTypeFichierRetour.Name = "comboBoxTypeFichierRetour";
            this.comboBoxTypeFichierRetour.Size = new System.Drawing.Size(250, 21);
            this.comboBoxTypeFichierRetour.TabIndex = 1;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(15, 58);
            this.label3.Name = "label3";
            this.label3.TabIndex = 2;
            this.label3.Text = "Répertoire :";
            // 
            // textBoxDossierRetour
            // 
            this.textBoxDossierRetour.Location = new System.Drawing.Point(120, 55);
            this.textBoxDossierRetour.Name = "textBoxDossierRetour";
            this.textBoxDossierRetour.Size = new System.Drawing.Size(415, 20);
            this.textBoxDossierRetour.TabIndex = 3;
            this.textBoxDossierRetour.Enter += new System.EventHandler(this.RemoveText);
            this.textBoxDossierRetour.Leave += new System.EventHandler(this.AddText);
            // 
            // btnSelectFolderRetour
            // 
            this.btnSelectFolderRetour.Location = new System.Drawing.Point(541, 53);
            this.btnSelectFolderRetour.Name = "btnSelectFolderRetour";
            this.btnSelectFolderRetour.Size = new System.Drawing.Size(95, 23);
            this.btnSelectFolderRetour.TabIndex = 4;
            this.btnSelectFolderRetour.Text = "Parcourir...";
            this.btnSelectFolderRetour.UseVisualStyleBackColor = true;
            this.btnSelectFolderRetour.Click += new System.EventHandler(this.btnSelectFolderRetour_Click);
            // 
            // btnDossierRetour
            // 
            this.btnDossierRetour.Location = new System.Drawing.Point(642, 53);
            this.btnDossierRetour.Name = "btnDossierRetour";
            this.btnDossierRetour.Size = new System.Drawing.Size(100, 23);
            this.btnDossierRetour.TabIndex = 5;
            this.btnDossierRetour.Text = "Ajouter";
            this.btnDossierRetour.UseVisualStyleBackColor = true;
            this.btnDossierRetour.Click += new System.EventHandler(this.buttonAjouterDossierRetour_Click);
            // 
            // dataGridViewFoldersRetour
            // 
            this.dataGridViewFoldersRetour.AllowUserToAddRows = false;
            this.dataGridViewFoldersRetour.AllowUserToResizeRows = false;
            this.dataGridViewFoldersRetour.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridViewFoldersRetour.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewFoldersRetour.Location = new System.Drawing.Point(15, 85);
            this.dataGridViewFoldersRetour.Name = "dataGridViewFoldersRetour";
            this.dataGridViewFoldersRetour.Size = new System.Drawing.Size(727, 200);
            this.dataGridViewFoldersRetour.TabIndex = 6;
            this.dataGridViewFoldersRetour.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFoldersRetour_CellClick);
            // 
            // groupBox8
            // 
            this.groupBox8.Controls.Add(this.labelVideoDemo);
            this.groupBox8.Controls.Add(this.label15);
            this.groupBox8.Controls.Add(this.buttonParametrerScriptPostTeletran);
            this.groupBox8.Controls.Add(this.cbLancePostTeletrans);
            this.groupBox8.Controls.Add(this.buttonSelectScript);
            this.groupBox8.Controls.Add(this.textBoxScriptPath);
            this.groupBox8.Controls.Add(this.checkBoxScrpitToExecute);
            this.groupBox8.Location = new System.Drawing.Point(6, 312);
            this.groupBox8.Name = "groupBox8";
            this.groupBox8.Size = new System.Drawing.Size(756, 170);
            this.groupBox8.TabIndex = 1;
            this.groupBox8.Text = "Après la récupération des fichiers";
            // 
            // checkBoxScrpitToExecute
            // 
            this.checkBoxScrpitToExecute.AutoSize = true;
            this.checkBoxScrpitToExecute.Location = new System.Drawing.Point(15, 25);
            this.checkBoxScrpitToExecute.Name = "checkBoxScrpitToExecute";
            this.checkBoxScrpitToExecute.TabIndex = 0;
            this.checkBoxScrpitToExecute.Text = "Exécuter un script après la récupération des fichiers :";
            this.checkBoxScrpitToExecute.UseVisualStyleBackColor = true;
            this.checkBoxScrpitToExecute.CheckedChanged += new System.EventHandler(this.checkBoxScrpitToExecute_CheckedChanged);
            // 
            // textBoxScriptPath
            // 
            this.textBoxScriptPath.Location = new System.Drawing.Point(35, 50);
            this.textBoxScriptPath.Name = "textBoxScriptPath";
            this.textBoxScriptPath.Size = new System.Drawing.Size(500, 20);
            this.textBoxScriptPath.TabIndex = 1;
            // 
            // buttonSelectScript
            // 
            this.buttonSelectScript.Location = new System.Drawing.Point(541, 48);
            this.buttonSelectScript.Name = "buttonSelectScript";
            this.buttonSelectScript.Size = new System.Drawing.Size(95, 23);
            this.buttonSelectScript.TabIndex = 2;
            this.buttonSelectScript.Text = "Parcourir...";
            this.buttonSelectScript.UseVisualStyleBackColor = true;
            this.buttonSelectScript.Click += new System.EventHandler(this.buttonSelectScript_Click);
            // 
            // cbLancePostTeletrans
            // 
            this.cbLancePostTeletrans.AutoSize = true;
            this.cbLancePostTeletrans.Location = new System.Drawing.Point(15, 85);
            this.cbLancePostTeletrans.Name = "cbLancePostTeletrans";
            this.cbLancePostTeletrans.TabIndex = 3;
            this.cbLancePostTeletrans.Text = "Lancer ScriptPostTeletran après la récupération des fichiers";
            this.cbLancePostTeletrans.UseVisualStyleBackColor = true;
            this.cbLancePostTeletrans.CheckedChanged += new System.EventHandler(this.cbLancePostTeletrans_CheckedChanged);
            // 
            // buttonParametrerScriptPostTeletran
            // 
            this.buttonParametrerScriptPostTeletran.Location = new System.Drawing.Point(35, 110);
            this.buttonParametrerScriptPostTeletran.Name = "buttonParametrerScriptPostTeletran";
            this.buttonParametrerScriptPostTeletran.Size = new System.Drawing.Size(200, 23);
            this.buttonParametrerScriptPostTeletran.TabIndex = 4;
            this.buttonParametrerScriptPostTeletran.Text = "Paramétrer ScriptPostTeletran";
            this.buttonParametrerScriptPostTeletran.UseVisualStyleBackColor = true;
            this.buttonParametrerScriptPostTeletran.Click += new System.EventHandler(this.executeScriptPostTeletran);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(35, 143);
            this.label15.Name = "label15";
            this.label15.TabIndex = 5;
            this.label15.Text = "Découvrir ScriptPostTeletran :";
            // 
            // labelVideoDemo
            // 
            this.labelVideoDemo.AutoSize = true;
            this.labelVideoDemo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.labelVideoDemo.ForeColor = System.Drawing.Color.Blue;
            this.labelVideoDemo.Location = new System.Drawing.Point(185, 143);
            this.labelVideoDemo.Name = "labelVideoDemo";
            this.labelVideoDemo.TabIndex = 6;
            this.labelVideoDemo.Text = "vidéo de démonstration";
            this.labelVideoDemo.Click += new System.EventHandler(this.labelVideoDemo_Click);
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(12, 12);
            this.label14.Name = "label14";
            this.label14.TabIndex = 0;
            this.label14.Text = "L'appairage se crée sur la plateforme web, dans le module Paramétrage > Général.";
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.buttonInstallService);
            this.groupBox5.Controls.Add(this.label9);
            this.groupBox5.Controls.Add(this.label8);
            this.groupBox5.Controls.Add(this.labelAppaiarageDateCreation);
            this.groupBox5.Controls.Add(this.label12);
            this.groupBox5.Controls.Add(this.labelAppaiarageMail);
            this.groupBox5.Controls.Add(this.label11);
            this.groupBox5.Controls.Add(this.labelAppaiarageUrl);
            this.groupBox5.Controls.Add(this.label10);
            this.groupBox5.Controls.Add(this.pictureBox1);
            this.groupBox5.Location = new System.Drawing.Point(6, 40);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(756, 260);
            this.groupBox5.TabIndex = 1;
            this.groupBox5.Text = "Appairage";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = global::LanteNo.Properties.Resources.certificate_icon;
            this.pictureBox1.Location = new System.Drawing.Point(15, 25);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(64, 64);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(95, 30);
            this.label10.Name = "label10";
            this.label10.TabIndex = 1;
            this.label10.Text = "URL de la plateforme :";
            // 
            // labelAppaiarageUrl
            // 
            this.labelAppaiarageUrl.AutoSize = true;
            this.labelAppaiarageUrl.Location = new System.Drawing.Point(250, 30);
            this.labelAppaiarageUrl.Name = "labelAppaiarageUrl";
            this.labelAppaiarageUrl.TabIndex = 2;
            this.labelAppaiarageUrl.Text = "-";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(95, 55);
            this.label11.Name = "label11";
            this.label11.TabIndex = 3;
            this.label11.Text = "E-mail :";
            // 
            // labelAppaiarageMail
            // 
            this.labelAppaiarageMail.AutoSize = true;
            this.labelAppaiarageMail.Location = new System.Drawing.Point(250, 55);
            this.labelAppaiarageMail.Name = "labelAppaiarageMail";
            this.labelAppaiarageMail.TabIndex = 4;
            this.labelAppaiarageMail.Text = "-";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(95, 80);
            this.label12.Name = "label12";
            this.label12.TabIndex = 5;
            this.label12.Text = "Date de l'appairage :";
            // 
            // labelAppaiarageDateCreation
            // 
            this.labelAppaiarageDateCreation.AutoSize = true;
            this.labelAppaiarageDateCreation.Location = new System.Drawing.Point(250, 80);
            this.labelAppaiarageDateCreation.Name = "labelAppaiarageDateCreation";
            this.labelAppaiarageDateCreation.TabIndex = 6;
            this.labelAppaiarageDateCreation.Text = "-";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Font = new System.Drawing.Font(this.Font, System.Drawing.FontStyle.Bold);
            this.label8.Location = new System.Drawing.Point(15, 125);
            this.label8.Name = "label8";
            this.label8.TabIndex = 7;
            this.label8.Text = "Service LanteNo";
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(15, 150);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(727, 40);
            this.label9.TabIndex = 8;
            this.label9.Text = "Le service synchronise les fichiers avec la plateforme sans que le navigateur soit ouvert.";
            // 
            // buttonInstallService
            // 
            this.buttonInstallService.Location = new System.Drawing.Point(15, 195);
            this.buttonInstallService.Name = "buttonInstallService";
            this.buttonInstallService.Size = new System.Drawing.Size(200, 25);
            this.buttonInstallService.TabIndex = 9;
            this.buttonInstallService.Text = "Installer le service";
            this.buttonInstallService.UseVisualStyleBackColor = true;
            this.buttonInstallService.Click += new System.EventHandler(this.buttonInstallService_Click);
            // 
            // groupBox7
            // 
            this.groupBox7.Controls.Add(this.panelFichiersAllee);
            this.groupBox7.Controls.Add(this.showTaskAller);
            this.groupBox7.Controls.Add(this.addTaskAller);
            this.groupBox7.Controls.Add(this.timePickerAller);
            this.groupBox7.Controls.Add(this.label7);
            this.groupBox7.Controls.Add(this.cbDimancheAller);
            this.groupBox7.Controls.Add(this.cbSamediAller);
            this.groupBox7.Controls.Add(this.cbVendrediAller);
            this.groupBox7.Controls.Add(this.cbJeudiAller);
            this.groupBox7.Controls.Add(this.cbMercrediAller);
            this.groupBox7.Controls.Add(this.cbMardiAller);
            this.groupBox7.Controls.Add(this.cbLundiAller);
            this.groupBox7.Controls.Add(this.comboBoxPeriodicite);
            this.groupBox7.Controls.Add(this.label6);
            this.groupBox7.Location = new System.Drawing.Point(6, 6);
            this.groupBox7.Name = "groupBox7";
            this.groupBox7.Size = new System.Drawing.Size(756, 235);
            this.groupBox7.TabIndex = 0;
            this.groupBox7.Text = "Tâche planifiée sens aller";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(15, 28);
            this.label6.Name = "label6";
            this.label6.TabIndex = 0;
            this.label6.Text = "Périodicité :";
            // 
            // comboBoxPeriodicite
            // 
            this.comboBoxPeriodicite.Items.AddRange(new object[] {
            "1 minute",
            "5 minutes",
            "30 minutes",
            "1 heure",
            "6 heures",
            "12 heures",
            "24 heures"});
            this.comboBoxPeriodicite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxPeriodicite.FormattingEnabled = true;
            this.comboBoxPeriodicite.Location = new System.Drawing.Point(120, 25);
            this.comboBoxPeriodicite.Name = "comboBoxPeriodicite";
            this.comboBoxPeriodicite.Size = new System.Drawing.Size(150, 21);
            this.comboBoxPeriodicite.TabIndex = 1;
            // 
            // cbLundiAller
            // 
            this.cbLundiAller.AutoSize = true;
            this.cbLundiAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbLundiAller.Checked = true;
            this.cbLundiAller.Location = new System.Drawing.Point(15, 55);
            this.cbLundiAller.Name = "cbLundiAller";
            this.cbLundiAller.TabIndex = 2;
            this.cbLundiAller.Text = "Lundi";
            this.cbLundiAller.UseVisualStyleBackColor = true;
            // 
            // cbMardiAller
            // 
            this.cbMardiAller.AutoSize = true;
            this.cbMardiAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMardiAller.Checked = true;
            this.cbMardiAller.Location = new System.Drawing.Point(105, 55);
            this.cbMardiAller.Name = "cbMardiAller";
            this.cbMardiAller.TabIndex = 3;
            this.cbMardiAller.Text = "Mardi";
            this.cbMardiAller.UseVisualStyleBackColor = true;
            // 
            // cbMercrediAller
            // 
            this.cbMercrediAller.AutoSize = true;
            this.cbMercrediAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMercrediAller.Checked = true;
            this.cbMercrediAller.Location = new System.Drawing.Point(195, 55);
            this.cbMercrediAller.Name = "cbMercrediAller";
            this.cbMercrediAller.TabIndex = 4;
            this.cbMercrediAller.Text = "Mercredi";
            this.cbMercrediAller.UseVisualStyleBackColor = true;
            // 
            // cbJeudiAller
            // 
            this.cbJeudiAller.AutoSize = true;
            this.cbJeudiAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbJeudiAller.Checked = true;
            this.cbJeudiAller.Location = new System.Drawing.Point(285, 55);
            this.cbJeudiAller.Name = "cbJeudiAller";
            this.cbJeudiAller.TabIndex = 5;
            this.cbJeudiAller.Text = "Jeudi";
            this.cbJeudiAller.UseVisualStyleBackColor = true;
            // 
            // cbVendrediAller
            // 
            this.cbVendrediAller.AutoSize = true;
            this.cbVendrediAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbVendrediAller.Checked = true;
            this.cbVendrediAller.Location = new System.Drawing.Point(375, 55);
            this.cbVendrediAller.Name = "cbVendrediAller";
            this.cbVendrediAller.TabIndex = 6;
            this.cbVendrediAller.Text = "Vendredi";
            this.cbVendrediAller.UseVisualStyleBackColor = true;
            // 
            // cbSamediAller
            // 
            this.cbSamediAller.AutoSize = true;
            this.cbSamediAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbSamediAller.Checked = true;
            this.cbSamediAller.Location = new System.Drawing.Point(465, 55);
            this.cbSamediAller.Name = "cbSamediAller";
            this.cbSamediAller.TabIndex = 7;
            this.cbSamediAller.Text = "Samedi";
            this.cbSamediAller.UseVisualStyleBackColor = true;
            // 
            // cbDimancheAller
            // 
            this.cbDimancheAller.AutoSize = true;
            this.cbDimancheAller.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbDimancheAller.Checked = true;
            this.cbDimancheAller.Location = new System.Drawing.Point(555, 55);
            this.cbDimancheAller.Name = "cbDimancheAller";
            this.cbDimancheAller.TabIndex = 8;
            this.cbDimancheAller.Text = "Dimanche";
            this.cbDimancheAller.UseVisualStyleBackColor = true;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(15, 88);
            this.label7.Name = "label7";
            this.label7.TabIndex = 9;
            this.label7.Text = "Heure :";
            // 
            // timePickerAller
            // 
            this.timePickerAller.CustomFormat = "HH:mm:ss";
            this.timePickerAller.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.timePickerAller.Location = new System.Drawing.Point(120, 85);
            this.timePickerAller.Name = "timePickerAller";
            this.timePickerAller.ShowUpDown = true;
            this.timePickerAller.Size = new System.Drawing.Size(100, 20);
            this.timePickerAller.TabIndex = 10;
            // 
            // addTaskAller
            // 
            this.addTaskAller.Location = new System.Drawing.Point(15, 120);
            this.addTaskAller.Name = "addTaskAller";
            this.addTaskAller.Size = new System.Drawing.Size(250, 25);
            this.addTaskAller.TabIndex = 11;
            this.addTaskAller.Text = "Créer / mettre à jour la tâche";
            this.addTaskAller.UseVisualStyleBackColor = true;
            this.addTaskAller.Click += new System.EventHandler(this.buttonInstallTaskAller_Click);
            // 
            // showTaskAller
            // 
            this.showTaskAller.Location = new System.Drawing.Point(275, 120);
            this.showTaskAller.Name = "showTaskAller";
            this.showTaskAller.Size = new System.Drawing.Size(200, 25);
            this.showTaskAller.TabIndex = 12;
            this.showTaskAller.Text = "Voir les tâches planifiées";
            this.showTaskAller.UseVisualStyleBackColor = true;
            this.showTaskAller.Visible = false;
            this.showTaskAller.Click += new System.EventHandler(this.showTaskScheduler_Click);
            // 
            // panelFichiersAllee
            // 
            this.panelFichiersAllee.Controls.Add(this.infoLastRunTaskAller);
            this.panelFichiersAllee.Controls.Add(this.labelCreationTaskAller);
            this.panelFichiersAllee.Controls.Add(this.pictureBox3);
            this.panelFichiersAllee.Location = new System.Drawing.Point(15, 155);
            this.panelFichiersAllee.Name = "panelFichiersAllee";
            this.panelFichiersAllee.Size = new System.Drawing.Size(720, 42);
            this.panelFichiersAllee.TabIndex = 13;
            // 
            // pictureBox3
            // 
            this.pictureBox3.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.pictureBox3.Location = new System.Drawing.Point(0, 4);
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.Size = new System.Drawing.Size(32, 32);
            this.pictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox3.TabIndex = 0;
            this.pictureBox3.TabStop = false;
            // 
            // labelCreationTaskAller
            // 
            this.labelCreationTaskAller.AutoSize = true;
            this.labelCreationTaskAller.Location = new System.Drawing.Point(40, 3);
            this.labelCreationTaskAller.Name = "labelCreationTaskAller";
            this.labelCreationTaskAller.TabIndex = 1;
            this.labelCreationTaskAller.Text = "Tâche enregistrée le : -";
            this.labelCreationTaskAller.Visible = false;
            // 
            // infoLastRunTaskAller
            // 
            this.infoLastRunTaskAller.AutoSize = true;
            this.infoLastRunTaskAller.Location = new System.Drawing.Point(40, 22);
            this.infoLastRunTaskAller.Name = "infoLastRunTaskAller";
            this.infoLastRunTaskAller.TabIndex = 2;
            this.infoLastRunTaskAller.Text = "Dernière exécution : -";
            this.infoLastRunTaskAller.Visible = false;
            // 
            // groupBox6
            // 
            this.groupBox6.Controls.Add(this.panelFichiersRetour);
            this.groupBox6.Controls.Add(this.showTaskRetour);
            this.groupBox6.Controls.Add(this.buttonAddTaskRetour);
            this.groupBox6.Controls.Add(this.timePickerTache);
            this.groupBox6.Controls.Add(this.label13);
            this.groupBox6.Controls.Add(this.cbDimanche);
            this.groupBox6.Controls.Add(this.cbSamedi);
            this.groupBox6.Controls.Add(this.cbVendredi);
            this.groupBox6.Controls.Add(this.cbJeudi);
            this.groupBox6.Controls.Add(this.cbMercredi);
            this.groupBox6.Controls.Add(this.cbMardi);
            this.groupBox6.Controls.Add(this.cbLundi);
            this.groupBox6.Location = new System.Drawing.Point(6, 247);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(756, 170);
            this.groupBox6.TabIndex = 1;
            this.groupBox6.Text = "Tâche planifiée sens retour";
            // 
            // cbLundi
            // 
            this.cbLundi.AutoSize = true;
            this.cbLundi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbLundi.Checked = true;
            this.cbLundi.Location = new System.Drawing.Point(15, 25);
            this.cbLundi.Name = "cbLundi";
            this.cbLundi.TabIndex = 0;
            this.cbLundi.Text = "Lundi";
            this.cbLundi.UseVisualStyleBackColor = true;
            // 
            // cbMardi
            // 
            this.cbMardi.AutoSize = true;
            this.cbMardi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMardi.Checked = true;
            this.cbMardi.Location = new System.Drawing.Point(105, 25);
            this.cbMardi.Name = "cbMardi";
            this.cbMardi.TabIndex = 1;
            this.cbMardi.Text = "Mardi";
            this.cbMardi.UseVisualStyleBackColor = true;
            // 
            // cbMercredi
            // 
            this.cbMercredi.AutoSize = true;
            this.cbMercredi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMercredi.Checked = true;
            this.cbMercredi.Location = new System.Drawing.Point(195, 25);
            this.cbMercredi.Name = "cbMercredi";
            this.cbMercredi.TabIndex = 2;
            this.cbMercredi.Text = "Mercredi";
            this.cbMercredi.UseVisualStyleBackColor = true;
            // 
            // cbJeudi
            // 
            this.cbJeudi.AutoSize = true;
            this.cbJeudi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbJeudi.Checked = true;
            this.cbJeudi.Location = new System.Drawing.Point(285, 25);
            this.cbJeudi.Name = "cbJeudi";
            this.cbJeudi.TabIndex = 3;
            this.cbJeudi.Text = "Jeudi";
            this.cbJeudi.UseVisualStyleBackColor = true;
            // 
            // cbVendredi
            // 
            this.cbVendredi.AutoSize = true;
            this.cbVendredi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbVendredi.Checked = true;
            this.cbVendredi.Location = new System.Drawing.Point(375, 25);
            this.cbVendredi.Name = "cbVendredi";
            this.cbVendredi.TabIndex = 4;
            this.cbVendredi.Text = "Vendredi";
            this.cbVendredi.UseVisualStyleBackColor = true;
            // 
            // cbSamedi
            // 
            this.cbSamedi.AutoSize = true;
            this.cbSamedi.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbSamedi.Checked = true;
            this.cbSamedi.Location = new System.Drawing.Point(465, 25);
            this.cbSamedi.Name = "cbSamedi";
            this.cbSamedi.TabIndex = 5;
            this.cbSamedi.Text = "Samedi";
            this.cbSamedi.UseVisualStyleBackColor = true;
            // 
            // cbDimanche
            // 
            this.cbDimanche.AutoSize = true;
            this.cbDimanche.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbDimanche.Checked = true;
            this.cbDimanche.Location = new System.Drawing.Point(555, 25);
            this.cbDimanche.Name = "cbDimanche";
            this.cbDimanche.TabIndex = 6;
            this.cbDimanche.Text = "Dimanche";
            this.cbDimanche.UseVisualStyleBackColor = true;
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(15, 58);
            this.label13.Name = "label13";
            this.label13.TabIndex = 7;
            this.label13.Text = "Heure :";
            // 
            // timePickerTache
            // 
            this.timePickerTache.CustomFormat = "HH:mm:ss";
            this.timePickerTache.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.timePickerTache.Location = new System.Drawing.Point(120, 55);
            this.timePickerTache.Name = "timePickerTache";
            this.timePickerTache.ShowUpDown = true;
            this.timePickerTache.Size = new System.Drawing.Size(100, 20);
            this.timePickerTache.TabIndex = 8;
            // 
            // buttonAddTaskRetour
            // 
            this.buttonAddTaskRetour.Location = new System.Drawing.Point(240, 53);
            this.buttonAddTaskRetour.Name = "buttonAddTaskRetour";
            this.buttonAddTaskRetour.Size = new System.Drawing.Size(230, 25);
            this.buttonAddTaskRetour.TabIndex = 9;
            this.buttonAddTaskRetour.Text = "Créer / mettre à jour la tâche";
            this.buttonAddTaskRetour.UseVisualStyleBackColor = true;
            this.buttonAddTaskRetour.Click += new System.EventHandler(this.buttonInstallTaskRetour_Click);
            // 
            // showTaskRetour
            // 
            this.showTaskRetour.Location = new System.Drawing.Point(480, 53);
            this.showTaskRetour.Name = "showTaskRetour";
            this.showTaskRetour.Size = new System.Drawing.Size(200, 25);
            this.showTaskRetour.TabIndex = 10;
            this.showTaskRetour.Text = "Voir les tâches planifiées";
            this.showTaskRetour.UseVisualStyleBackColor = true;
            this.showTaskRetour.Visible = false;
            this.showTaskRetour.Click += new System.EventHandler(this.showTaskScheduler_Click);
            // 
            // panelFichiersRetour
            // 
            this.panelFichiersRetour.Controls.Add(this.infoLastRunTaskRetour);
            this.panelFichiersRetour.Controls.Add(this.labelCreationTaskRetour);
            this.panelFichiersRetour.Controls.Add(this.pictureBox2);
            this.panelFichiersRetour.Location = new System.Drawing.Point(15, 90);
            this.panelFichiersRetour.Name = "panelFichiersRetour";
            this.panelFichiersRetour.Size = new System.Drawing.Size(726, 42);
            this.panelFichiersRetour.TabIndex = 11;
            // 
            // pictureBox2
            // 
            this.pictureBox2.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.pictureBox2.Location = new System.Drawing.Point(0, 4);
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.Size = new System.Drawing.Size(32, 32);
            this.pictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox2.TabIndex = 0;
            this.pictureBox2.TabStop = false;
            // 
            // labelCreationTaskRetour
            // 
            this.labelCreationTaskRetour.AutoSize = true;
            this.labelCreationTaskRetour.Location = new System.Drawing.Point(40, 3);
            this.labelCreationTaskRetour.Name = "labelCreationTaskRetour";
            this.labelCreationTaskRetour.TabIndex = 1;
            this.labelCreationTaskRetour.Text = "Tâche enregistrée le : -";
            this.labelCreationTaskRetour.Visible = false;
            // 
            // infoLastRunTaskRetour
            // 
            this.infoLastRunTaskRetour.AutoSize = true;
            this.infoLastRunTaskRetour.Location = new System.Drawing.Point(40, 22);
            this.infoLastRunTaskRetour.Name = "infoLastRunTaskRetour";
            this.infoLastRunTaskRetour.TabIndex = 2;
            this.infoLastRunTaskRetour.Text = "Dernière exécution : -";
            this.infoLastRunTaskRetour.Visible = false;
            // 
            // tabControlFactures
            // 
            this.tabControlFactures.Controls.Add(this.tabPage7);
            this.tabControlFactures.Controls.Add(this.tabPage10);
            this.tabControlFactures.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlFactures.Name = "tabControlFactures";
            this.tabControlFactures.TabIndex = 0;
            // 
            // tabPage7
            // 
            this.tabPage7.Controls.Add(this.groupBox11);
            this.tabPage7.Controls.Add(this.groupBox10);
            this.tabPage7.Controls.Add(this.groupBoxFacFourn);
            this.tabPage7.Location = new System.Drawing.Point(4, 22);
            this.tabPage7.Name = "tabPage7";
            this.tabPage7.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage7.Size = new System.Drawing.Size(752, 442);
            this.tabPage7.TabIndex = 0;
            this.tabPage7.Text = "Factures fournisseur";
            this.tabPage7.UseVisualStyleBackColor = true;
            // 
            // groupBoxFacFourn
            // 
            this.groupBoxFacFourn.Controls.Add(this.dataGridView_FacFourn_Folders);
            this.groupBoxFacFourn.Controls.Add(this.btn_FacFourn_AddFolder);
            this.groupBoxFacFourn.Controls.Add(this.btn__FacFourn_ParcourirFolder);
            this.groupBoxFacFourn.Controls.Add(this.tb_FacFourn_FolderPath);
            this.groupBoxFacFourn.Location = new System.Drawing.Point(6, 6);
            this.groupBoxFacFourn.Name = "groupBoxFacFourn";
            this.groupBoxFacFourn.Size = new System.Drawing.Size(740, 150);
            this.groupBoxFacFourn.TabIndex = 0;
            this.groupBoxFacFourn.Text = "Répertoires des factures fournisseur";
            // 
            // tb_FacFourn_FolderPath
            // 
            this.tb_FacFourn_FolderPath.Location = new System.Drawing.Point(15, 25);
            this.tb_FacFourn_FolderPath.Name = "tb_FacFourn_FolderPath";
            this.tb_FacFourn_FolderPath.Size = new System.Drawing.Size(500, 20);
            this.tb_FacFourn_FolderPath.TabIndex = 0;
            this.tb_FacFourn_FolderPath.Enter += new System.EventHandler(this.RemoveText);
            this.tb_FacFourn_FolderPath.Leave += new System.EventHandler(this.AddText);
            // 
            // btn__FacFourn_ParcourirFolder
            // 
            this.btn__FacFourn_ParcourirFolder.Location = new System.Drawing.Point(521, 23);
            this.btn__FacFourn_ParcourirFolder.Name = "btn__FacFourn_ParcourirFolder";
            this.btn__FacFourn_ParcourirFolder.Size = new System.Drawing.Size(95, 23);
            this.btn__FacFourn_ParcourirFolder.TabIndex = 1;
            this.btn__FacFourn_ParcourirFolder.Text = "Parcourir...";
            this.btn__FacFourn_ParcourirFolder.UseVisualStyleBackColor = true;
            this.btn__FacFourn_ParcourirFolder.Click += new System.EventHandler(this.SelectFacFournFolderToAdd);
            // 
            // btn_FacFourn_AddFolder
            // 
            this.btn_FacFourn_AddFolder.Location = new System.Drawing.Point(622, 23);
            this.btn_FacFourn_AddFolder.Name = "btn_FacFourn_AddFolder";
            this.btn_FacFourn_AddFolder.Size = new System.Drawing.Size(100, 23);
            this.btn_FacFourn_AddFolder.TabIndex = 2;
            this.btn_FacFourn_AddFolder.Text = "Ajouter";
            this.btn_FacFourn_AddFolder.UseVisualStyleBackColor = true;
            this.btn_FacFourn_AddFolder.Click += new System.EventHandler(this.AddFacFournFolder);
            // 
            // dataGridView_FacFourn_Folders
            // 
            this.dataGridView_FacFourn_Folders.AllowUserToAddRows = false;
            this.dataGridView_FacFourn_Folders.AllowUserToResizeRows = false;
            this.dataGridView_FacFourn_Folders.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridView_FacFourn_Folders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_FacFourn_Folders.Location = new System.Drawing.Point(15, 55);
            this.dataGridView_FacFourn_Folders.Name = "dataGridView_FacFourn_Folders";
            this.dataGridView_FacFourn_Folders.Size = new System.Drawing.Size(707, 85);
            this.dataGridView_FacFourn_Folders.TabIndex = 3;
            this.dataGridView_FacFourn_Folders.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_FacFournFolders_CellClick);
            this.dataGridView_FacFourn_Folders.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_FacFournFolders_CellMouseEnter);
            this.dataGridView_FacFourn_Folders.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dataGridView_FacFournFolders_CellValidating);
            // 
            // groupBox10
            // 
            this.groupBox10.Controls.Add(this.btn_FacFourn_ParcourirDeplace);
            this.groupBox10.Controls.Add(this.tb_FacFourn_DeplacePath);
            this.groupBox10.Controls.Add(this.rBtn_FacFourn_TraiteeDate_Deplace);
            this.groupBox10.Controls.Add(this.rBtn_FacFourn_Suppression);
            this.groupBox10.Controls.Add(this.rBtn_FacFourn_DirDone);
            this.groupBox10.Location = new System.Drawing.Point(6, 160);
            this.groupBox10.Name = "groupBox10";
            this.groupBox10.Size = new System.Drawing.Size(740, 105);
            this.groupBox10.TabIndex = 1;
            this.groupBox10.Text = "Action après l'envoi des factures";
            // 
            // rBtn_FacFourn_DirDone
            // 
            this.rBtn_FacFourn_DirDone.AutoSize = true;
            this.rBtn_FacFourn_DirDone.Checked = true;
            this.rBtn_FacFourn_DirDone.Location = new System.Drawing.Point(15, 22);
            this.rBtn_FacFourn_DirDone.Name = "rBtn_FacFourn_DirDone";
            this.rBtn_FacFourn_DirDone.TabIndex = 0;
            this.rBtn_FacFourn_DirDone.TabStop = true;
            this.rBtn_FacFourn_DirDone.Text = "Déplacer les factures dans le sous-répertoire DIRDONE";
            this.rBtn_FacFourn_DirDone.UseVisualStyleBackColor = true;
            this.rBtn_FacFourn_DirDone.CheckedChanged += new System.EventHandler(this.disable_FacFourn_Deplacement);
            // 
            // rBtn_FacFourn_Suppression
            // 
            this.rBtn_FacFourn_Suppression.AutoSize = true;
            this.rBtn_FacFourn_Suppression.Location = new System.Drawing.Point(15, 45);
            this.rBtn_FacFourn_Suppression.Name = "rBtn_FacFourn_Suppression";
            this.rBtn_FacFourn_Suppression.TabIndex = 1;
            this.rBtn_FacFourn_Suppression.TabStop = true;
            this.rBtn_FacFourn_Suppression.Text = "Supprimer les factures";
            this.rBtn_FacFourn_Suppression.UseVisualStyleBackColor = true;
            this.rBtn_FacFourn_Suppression.CheckedChanged += new System.EventHandler(this.disable_FacFourn_Deplacement);
            // 
            // rBtn_FacFourn_TraiteeDate_Deplace
            // 
            this.rBtn_FacFourn_TraiteeDate_Deplace.AutoSize = true;
            this.rBtn_FacFourn_TraiteeDate_Deplace.Location = new System.Drawing.Point(15, 68);
            this.rBtn_FacFourn_TraiteeDate_Deplace.Name = "rBtn_FacFourn_TraiteeDate_Deplace";
            this.rBtn_FacFourn_TraiteeDate_Deplace.TabIndex = 2;
            this.rBtn_FacFourn_TraiteeDate_Deplace.TabStop = true;
            this.rBtn_FacFourn_TraiteeDate_Deplace.Text = "Horodater et déplacer dans :";
            this.rBtn_FacFourn_TraiteeDate_Deplace.UseVisualStyleBackColor = true;
            this.rBtn_FacFourn_TraiteeDate_Deplace.Click += new System.EventHandler(this.enable_FacFourn_Deplacement);
            // 
            // tb_FacFourn_DeplacePath
            // 
            this.tb_FacFourn_DeplacePath.Enabled = false;
            this.tb_FacFourn_DeplacePath.Location = new System.Drawing.Point(200, 67);
            this.tb_FacFourn_DeplacePath.Name = "tb_FacFourn_DeplacePath";
            this.tb_FacFourn_DeplacePath.Size = new System.Drawing.Size(316, 20);
            this.tb_FacFourn_DeplacePath.TabIndex = 3;
            // 
            // btn_FacFourn_ParcourirDeplace
            // 
            this.btn_FacFourn_ParcourirDeplace.Enabled = false;
            this.btn_FacFourn_ParcourirDeplace.Location = new System.Drawing.Point(521, 65);
            this.btn_FacFourn_ParcourirDeplace.Name = "btn_FacFourn_ParcourirDeplace";
            this.btn_FacFourn_ParcourirDeplace.Size = new System.Drawing.Size(95, 23);
            this.btn_FacFourn_ParcourirDeplace.TabIndex = 4;
            this.btn_FacFourn_ParcourirDeplace.Text = "Parcourir...";
            this.btn_FacFourn_ParcourirDeplace.UseVisualStyleBackColor = true;
            this.btn_FacFourn_ParcourirDeplace.Click += new System.EventHandler(this.buttonSelection_FacFourn_Deplacement_Click);
            // 
            // groupBox11
            // 
            this.groupBox11.Controls.Add(this.panel2);
            this.groupBox11.Controls.Add(this.btnShowTask_FacFourn);
            this.groupBox11.Controls.Add(this.buttonInstallTaskFacFourn);
            this.groupBox11.Controls.Add(this.dtPicker_Tache_FacFourn);
            this.groupBox11.Controls.Add(this.label19);
            this.groupBox11.Controls.Add(this.cbDimanche_FacFourn);
            this.groupBox11.Controls.Add(this.cbSamedi_FacFourn);
            this.groupBox11.Controls.Add(this.cbVendredi_FacFourn);
            this.groupBox11.Controls.Add(this.cbJeudi_FacFourn);
            this.groupBox11.Controls.Add(this.cbMercredi_FacFourn);
            this.groupBox11.Controls.Add(this.cbMardi_FacFourn);
            this.groupBox11.Controls.Add(this.cbLundi_FacFourn);
            this.groupBox11.Controls.Add(this.comboBoxPeriodicite_FacFourn);
            this.groupBox11.Controls.Add(this.label20);
            this.groupBox11.Location = new System.Drawing.Point(6, 269);
            this.groupBox11.Name = "groupBox11";
            this.groupBox11.Size = new System.Drawing.Size(740, 170);
            this.groupBox11.TabIndex = 2;
            this.groupBox11.Text = "Tâche planifiée factures fournisseur";
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(600, 0);
            this.label20.Name = "label20";
            this.label20.TabIndex = 0;
            this.label20.Text = "Périodicité :";
            this.label20.Visible = false;
            // 
            // comboBoxPeriodicite_FacFourn
            // 
            this.comboBoxPeriodicite_FacFourn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxPeriodicite_FacFourn.FormattingEnabled = true;
            this.comboBoxPeriodicite_FacFourn.Location = new System.Drawing.Point(680, 0);
            this.comboBoxPeriodicite_FacFourn.Name = "comboBoxPeriodicite_FacFourn";
            this.comboBoxPeriodicite_FacFourn.Size = new System.Drawing.Size(50, 21);
            this.comboBoxPeriodicite_FacFourn.TabIndex = 1;
            this.comboBoxPeriodicite_FacFourn.Visible = false;
            // 
            // cbLundi_FacFourn
            // 
            this.cbLundi_FacFourn.AutoSize = true;
            this.cbLundi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbLundi_FacFourn.Checked = true;
            this.cbLundi_FacFourn.Location = new System.Drawing.Point(15, 25);
            this.cbLundi_FacFourn.Name = "cbLundi_FacFourn";
            this.cbLundi_FacFourn.TabIndex = 2;
            this.cbLundi_FacFourn.Text = "Lundi";
            this.cbLundi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbMardi_FacFourn
            // 
            this.cbMardi_FacFourn.AutoSize = true;
            this.cbMardi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMardi_FacFourn.Checked = true;
            this.cbMardi_FacFourn.Location = new System.Drawing.Point(105, 25);
            this.cbMardi_FacFourn.Name = "cbMardi_FacFourn";
            this.cbMardi_FacFourn.TabIndex = 3;
            this.cbMardi_FacFourn.Text = "Mardi";
            this.cbMardi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbMercredi_FacFourn
            // 
            this.cbMercredi_FacFourn.AutoSize = true;
            this.cbMercredi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMercredi_FacFourn.Checked = true;
            this.cbMercredi_FacFourn.Location = new System.Drawing.Point(195, 25);
            this.cbMercredi_FacFourn.Name = "cbMercredi_FacFourn";
            this.cbMercredi_FacFourn.TabIndex = 4;
            this.cbMercredi_FacFourn.Text = "Mercredi";
            this.cbMercredi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbJeudi_FacFourn
            // 
            this.cbJeudi_FacFourn.AutoSize = true;
            this.cbJeudi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbJeudi_FacFourn.Checked = true;
            this.cbJeudi_FacFourn.Location = new System.Drawing.Point(285, 25);
            this.cbJeudi_FacFourn.Name = "cbJeudi_FacFourn";
            this.cbJeudi_FacFourn.TabIndex = 5;
            this.cbJeudi_FacFourn.Text = "Jeudi";
            this.cbJeudi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbVendredi_FacFourn
            // 
            this.cbVendredi_FacFourn.AutoSize = true;
            this.cbVendredi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbVendredi_FacFourn.Checked = true;
            this.cbVendredi_FacFourn.Location = new System.Drawing.Point(375, 25);
            this.cbVendredi_FacFourn.Name = "cbVendredi_FacFourn";
            this.cbVendredi_FacFourn.TabIndex = 6;
            this.cbVendredi_FacFourn.Text = "Vendredi";
            this.cbVendredi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbSamedi_FacFourn
            // 
            this.cbSamedi_FacFourn.AutoSize = true;
            this.cbSamedi_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbSamedi_FacFourn.Checked = true;
            this.cbSamedi_FacFourn.Location = new System.Drawing.Point(465, 25);
            this.cbSamedi_FacFourn.Name = "cbSamedi_FacFourn";
            this.cbSamedi_FacFourn.TabIndex = 7;
            this.cbSamedi_FacFourn.Text = "Samedi";
            this.cbSamedi_FacFourn.UseVisualStyleBackColor = true;
            // 
            // cbDimanche_FacFourn
            // 
            this.cbDimanche_FacFourn.AutoSize = true;
            this.cbDimanche_FacFourn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbDimanche_FacFourn.Checked = true;
            this.cbDimanche_FacFourn.Location = new System.Drawing.Point(555, 25);
            this.cbDimanche_FacFourn.Name = "cbDimanche_FacFourn";
            this.cbDimanche_FacFourn.TabIndex = 8;
            this.cbDimanche_FacFourn.Text = "Dimanche";
            this.cbDimanche_FacFourn.UseVisualStyleBackColor = true;
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Location = new System.Drawing.Point(15, 58);
            this.label19.Name = "label19";
            this.label19.TabIndex = 9;
            this.label19.Text = "Heure :";
            // 
            // dtPicker_Tache_FacFourn
            // 
            this.dtPicker_Tache_FacFourn.CustomFormat = "HH:mm:ss";
            this.dtPicker_Tache_FacFourn.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtPicker_Tache_FacFourn.Location = new System.Drawing.Point(120, 55);
            this.dtPicker_Tache_FacFourn.Name = "dtPicker_Tache_FacFourn";
            this.dtPicker_Tache_FacFourn.ShowUpDown = true;
            this.dtPicker_Tache_FacFourn.Size = new System.Drawing.Size(100, 20);
            this.dtPicker_Tache_FacFourn.TabIndex = 10;
            // 
            // buttonInstallTaskFacFourn
            // 
            this.buttonInstallTaskFacFourn.Location = new System.Drawing.Point(240, 53);
            this.buttonInstallTaskFacFourn.Name = "buttonInstallTaskFacFourn";
            this.buttonInstallTaskFacFourn.Size = new System.Drawing.Size(230, 25);
            this.buttonInstallTaskFacFourn.TabIndex = 11;
            this.buttonInstallTaskFacFourn.Text = "Créer / mettre à jour la tâche";
            this.buttonInstallTaskFacFourn.UseVisualStyleBackColor = true;
            this.buttonInstallTaskFacFourn.Click += new System.EventHandler(this.buttonInstallTaskFacFourn_Click);
            // 
            // btnShowTask_FacFourn
            // 
            this.btnShowTask_FacFourn.Location = new System.Drawing.Point(480, 53);
            this.btnShowTask_FacFourn.Name = "btnShowTask_FacFourn";
            this.btnShowTask_FacFourn.Size = new System.Drawing.Size(200, 25);
            this.btnShowTask_FacFourn.TabIndex = 12;
            this.btnShowTask_FacFourn.Text = "Voir les tâches planifiées";
            this.btnShowTask_FacFourn.UseVisualStyleBackColor = true;
            this.btnShowTask_FacFourn.Visible = false;
            this.btnShowTask_FacFourn.Click += new System.EventHandler(this.showTaskScheduler_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lblLastRun_Tache_FacFourn);
            this.panel2.Controls.Add(this.lblCreation_Tache_FacFourn);
            this.panel2.Controls.Add(this.pictureBox4);
            this.panel2.Location = new System.Drawing.Point(15, 90);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(710, 42);
            this.panel2.TabIndex = 13;
            // 
            // pictureBox4
            // 
            this.pictureBox4.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.pictureBox4.Location = new System.Drawing.Point(0, 4);
            this.pictureBox4.Name = "pictureBox4";
            this.pictureBox4.Size = new System.Drawing.Size(32, 32);
            this.pictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox4.TabIndex = 0;
            this.pictureBox4.TabStop = false;
            // 
            // lblCreation_Tache_FacFourn
            // 
            this.lblCreation_Tache_FacFourn.AutoSize = true;
            this.lblCreation_Tache_FacFourn.Location = new System.Drawing.Point(40, 3);
            this.lblCreation_Tache_FacFourn.Name = "lblCreation_Tache_FacFourn";
            this.lblCreation_Tache_FacFourn.TabIndex = 1;
            this.lblCreation_Tache_FacFourn.Text = "Tâche enregistrée le : -";
            this.lblCreation_Tache_FacFourn.Visible = false;
            // 
            // lblLastRun_Tache_FacFourn
            // 
            this.lblLastRun_Tache_FacFourn.AutoSize = true;
            this.lblLastRun_Tache_FacFourn.Location = new System.Drawing.Point(40, 22);
            this.lblLastRun_Tache_FacFourn.Name = "lblLastRun_Tache_FacFourn";
            this.lblLastRun_Tache_FacFourn.TabIndex = 2;
            this.lblLastRun_Tache_FacFourn.Text = "Dernière exécution : -";
            this.lblLastRun_Tache_FacFourn.Visible = false;
            // 
            // tabPage10
            // 
            this.tabPage10.Controls.Add(this.groupBox12);
            this.tabPage10.Controls.Add(this.groupBox13);
            this.tabPage10.Controls.Add(this.groupBoxFacClient);
            this.tabPage10.Location = new System.Drawing.Point(4, 22);
            this.tabPage10.Name = "tabPage10";
            this.tabPage10.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage10.Size = new System.Drawing.Size(752, 442);
            this.tabPage10.TabIndex = 1;
            this.tabPage10.Text = "Factures client";
            this.tabPage10.UseVisualStyleBackColor = true;
            // 
            // groupBoxFacClient
            // 
            this.groupBoxFacClient.Controls.Add(this.dataGridView_FacClient_Folders);
            this.groupBoxFacClient.Controls.Add(this.btn_FacClient_AddFolder);
            this.groupBoxFacClient.Controls.Add(this.btn__FacClient_ParcourirFolder);
            this.groupBoxFacClient.Controls.Add(this.tb_FacClient_FolderPath);
            this.groupBoxFacClient.Location = new System.Drawing.Point(6, 6);
            this.groupBoxFacClient.Name = "groupBoxFacClient";
            this.groupBoxFacClient.Size = new System.Drawing.Size(740, 150);
            this.groupBoxFacClient.TabIndex = 0;
            this.groupBoxFacClient.Text = "Répertoires des factures client";
            // 
            // tb_FacClient_FolderPath
            // 
            this.tb_FacClient_FolderPath.Location = new System.Drawing.Point(15, 25);
            this.tb_FacClient_FolderPath.Name = "tb_FacClient_FolderPath";
            this.tb_FacClient_FolderPath.Size = new System.Drawing.Size(500, 20);
            this.tb_FacClient_FolderPath.TabIndex = 0;
            this.tb_FacClient_FolderPath.Enter += new System.EventHandler(this.RemoveText);
            this.tb_FacClient_FolderPath.Leave += new System.EventHandler(this.AddText);
            // 
            // btn__FacClient_ParcourirFolder
            // 
            this.btn__FacClient_ParcourirFolder.Location = new System.Drawing.Point(521, 23);
            this.btn__FacClient_ParcourirFolder.Name = "btn__FacClient_ParcourirFolder";
            this.btn__FacClient_ParcourirFolder.Size = new System.Drawing.Size(95, 23);
            this.btn__FacClient_ParcourirFolder.TabIndex = 1;
            this.btn__FacClient_ParcourirFolder.Text = "Parcourir...";
            this.btn__FacClient_ParcourirFolder.UseVisualStyleBackColor = true;
            this.btn__FacClient_ParcourirFolder.Click += new System.EventHandler(this.SelectFacClientFolderToAdd);
            // 
            // btn_FacClient_AddFolder
            // 
            this.btn_FacClient_AddFolder.Location = new System.Drawing.Point(622, 23);
            this.btn_FacClient_AddFolder.Name = "btn_FacClient_AddFolder";
            this.btn_FacClient_AddFolder.Size = new System.Drawing.Size(100, 23);
            this.btn_FacClient_AddFolder.TabIndex = 2;
            this.btn_FacClient_AddFolder.Text = "Ajouter";
            this.btn_FacClient_AddFolder.UseVisualStyleBackColor = true;
            this.btn_FacClient_AddFolder.Click += new System.EventHandler(this.AddFacClientFolder);
            // 
            // dataGridView_FacClient_Folders
            // 
            this.dataGridView_FacClient_Folders.AllowUserToAddRows = false;
            this.dataGridView_FacClient_Folders.AllowUserToResizeRows = false;
            this.dataGridView_FacClient_Folders.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridView_FacClient_Folders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_FacClient_Folders.Location = new System.Drawing.Point(15, 55);
            this.dataGridView_FacClient_Folders.Name = "dataGridView_FacClient_Folders";
            this.dataGridView_FacClient_Folders.Size = new System.Drawing.Size(707, 85);
            this.dataGridView_FacClient_Folders.TabIndex = 3;
            this.dataGridView_FacClient_Folders.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_FacFournFolders_CellMouseEnter);
            // 
            // groupBox13
            // 
            this.groupBox13.Controls.Add(this.btn_FacClient_ParcourirDeplace);
            this.groupBox13.Controls.Add(this.tb_FacClient_DeplacePath);
            this.groupBox13.Controls.Add(this.rBtn_FacClient_TraiteeDate_Deplace);
            this.groupBox13.Controls.Add(this.rBtn_FacClient_Suppression);
            this.groupBox13.Controls.Add(this.rBtn_FacClient_DirDone);
            this.groupBox13.Location = new System.Drawing.Point(6, 160);
            this.groupBox13.Name = "groupBox13";
            this.groupBox13.Size = new System.Drawing.Size(740, 105);
            this.groupBox13.TabIndex = 1;
            this.groupBox13.Text = "Action après l'envoi des factures";
            // 
            // rBtn_FacClient_DirDone
            // 
            this.rBtn_FacClient_DirDone.AutoSize = true;
            this.rBtn_FacClient_DirDone.Checked = true;
            this.rBtn_FacClient_DirDone.Location = new System.Drawing.Point(15, 22);
            this.rBtn_FacClient_DirDone.Name = "rBtn_FacClient_DirDone";
            this.rBtn_FacClient_DirDone.TabIndex = 0;
            this.rBtn_FacClient_DirDone.TabStop = true;
            this.rBtn_FacClient_DirDone.Text = "Déplacer les factures dans le sous-répertoire DIRDONE";
            this.rBtn_FacClient_DirDone.UseVisualStyleBackColor = true;
            this.rBtn_FacClient_DirDone.CheckedChanged += new System.EventHandler(this.disable_FacClient_Deplacement);
            // 
            // rBtn_FacClient_Suppression
            // 
            this.rBtn_FacClient_Suppression.AutoSize = true;
            this.rBtn_FacClient_Suppression.Location = new System.Drawing.Point(15, 45);
            this.rBtn_FacClient_Suppression.Name = "rBtn_FacClient_Suppression";
            this.rBtn_FacClient_Suppression.TabIndex = 1;
            this.rBtn_FacClient_Suppression.TabStop = true;
            this.rBtn_FacClient_Suppression.Text = "Supprimer les factures";
            this.rBtn_FacClient_Suppression.UseVisualStyleBackColor = true;
            this.rBtn_FacClient_Suppression.CheckedChanged += new System.EventHandler(this.disable_FacClient_Deplacement);
            // 
            // rBtn_FacClient_TraiteeDate_Deplace
            // 
            this.rBtn_FacClient_TraiteeDate_Deplace.AutoSize = true;
            this.rBtn_FacClient_TraiteeDate_Deplace.Location = new System.Drawing.Point(15, 68);
            this.rBtn_FacClient_TraiteeDate_Deplace.Name = "rBtn_FacClient_TraiteeDate_Deplace";
            this.rBtn_FacClient_TraiteeDate_Deplace.TabIndex = 2;
            this.rBtn_FacClient_TraiteeDate_Deplace.TabStop = true;
            this.rBtn_FacClient_TraiteeDate_Deplace.Text = "Horodater et déplacer dans :";
            this.rBtn_FacClient_TraiteeDate_Deplace.UseVisualStyleBackColor = true;
            this.rBtn_FacClient_TraiteeDate_Deplace.Click += new System.EventHandler(this.enable_FacClient_Deplacement);
            // 
            // tb_FacClient_DeplacePath
            // 
            this.tb_FacClient_DeplacePath.Enabled = false;
            this.tb_FacClient_DeplacePath.Location = new System.Drawing.Point(200, 67);
            this.tb_FacClient_DeplacePath.Name = "tb_FacClient_DeplacePath";
            this.tb_FacClient_DeplacePath.Size = new System.Drawing.Size(316, 20);
            this.tb_FacClient_DeplacePath.TabIndex = 3;
            // 
            // btn_FacClient_ParcourirDeplace
            // 
            this.btn_FacClient_ParcourirDeplace.Enabled = false;
            this.btn_FacClient_ParcourirDeplace.Location = new System.Drawing.Point(521, 65);
            this.btn_FacClient_ParcourirDeplace.Name = "btn_FacClient_ParcourirDeplace";
            this.btn_FacClient_ParcourirDeplace.Size = new System.Drawing.Size(95, 23);
            this.btn_FacClient_ParcourirDeplace.TabIndex = 4;
            this.btn_FacClient_ParcourirDeplace.Text = "Parcourir...";
            this.btn_FacClient_ParcourirDeplace.UseVisualStyleBackColor = true;
            this.btn_FacClient_ParcourirDeplace.Click += new System.EventHandler(this.buttonSelection_FacClient_Deplacement_Click);
            // 
            // groupBox12
            // 
            this.groupBox12.Controls.Add(this.panel1);
            this.groupBox12.Controls.Add(this.btnShowTask_FacClient);
            this.groupBox12.Controls.Add(this.buttonInstallTaskFacClient);
            this.groupBox12.Controls.Add(this.dtPicker_Tache_FacClient);
            this.groupBox12.Controls.Add(this.label18);
            this.groupBox12.Controls.Add(this.cbDimanche_FacClient);
            this.groupBox12.Controls.Add(this.cbSamedi_FacClient);
            this.groupBox12.Controls.Add(this.cbVendredi_FacClient);
            this.groupBox12.Controls.Add(this.cbJeudi_FacClient);
            this.groupBox12.Controls.Add(this.cbMercredi_FacClient);
            this.groupBox12.Controls.Add(this.cbMardi_FacClient);
            this.groupBox12.Controls.Add(this.cbLundi_FacClient);
            this.groupBox12.Controls.Add(this.comboBoxPeriodicite_FacClient);
            this.groupBox12.Controls.Add(this.label21);
            this.groupBox12.Location = new System.Drawing.Point(6, 269);
            this.groupBox12.Name = "groupBox12";
            this.groupBox12.Size = new System.Drawing.Size(740, 170);
            this.groupBox12.TabIndex = 2;
            this.groupBox12.Text = "Tâche planifiée factures client";
            // 
            // label21
            // 
            this.label21.AutoSize = true;
            this.label21.Location = new System.Drawing.Point(600, 0);
            this.label21.Name = "label21";
            this.label21.TabIndex = 0;
            this.label21.Text = "Périodicité :";
            this.label21.Visible = false;
            // 
            // comboBoxPeriodicite_FacClient
            // 
            this.comboBoxPeriodicite_FacClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxPeriodicite_FacClient.FormattingEnabled = true;
            this.comboBoxPeriodicite_FacClient.Location = new System.Drawing.Point(680, 0);
            this.comboBoxPeriodicite_FacClient.Name = "comboBoxPeriodicite_FacClient";
            this.comboBoxPeriodicite_FacClient.Size = new System.Drawing.Size(50, 21);
            this.comboBoxPeriodicite_FacClient.TabIndex = 1;
            this.comboBoxPeriodicite_FacClient.Visible = false;
            // 
            // cbLundi_FacClient
            // 
            this.cbLundi_FacClient.AutoSize = true;
            this.cbLundi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbLundi_FacClient.Checked = true;
            this.cbLundi_FacClient.Location = new System.Drawing.Point(15, 25);
            this.cbLundi_FacClient.Name = "cbLundi_FacClient";
            this.cbLundi_FacClient.TabIndex = 2;
            this.cbLundi_FacClient.Text = "Lundi";
            this.cbLundi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbMardi_FacClient
            // 
            this.cbMardi_FacClient.AutoSize = true;
            this.cbMardi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMardi_FacClient.Checked = true;
            this.cbMardi_FacClient.Location = new System.Drawing.Point(105, 25);
            this.cbMardi_FacClient.Name = "cbMardi_FacClient";
            this.cbMardi_FacClient.TabIndex = 3;
            this.cbMardi_FacClient.Text = "Mardi";
            this.cbMardi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbMercredi_FacClient
            // 
            this.cbMercredi_FacClient.AutoSize = true;
            this.cbMercredi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbMercredi_FacClient.Checked = true;
            this.cbMercredi_FacClient.Location = new System.Drawing.Point(195, 25);
            this.cbMercredi_FacClient.Name = "cbMercredi_FacClient";
            this.cbMercredi_FacClient.TabIndex = 4;
            this.cbMercredi_FacClient.Text = "Mercredi";
            this.cbMercredi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbJeudi_FacClient
            // 
            this.cbJeudi_FacClient.AutoSize = true;
            this.cbJeudi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbJeudi_FacClient.Checked = true;
            this.cbJeudi_FacClient.Location = new System.Drawing.Point(285, 25);
            this.cbJeudi_FacClient.Name = "cbJeudi_FacClient";
            this.cbJeudi_FacClient.TabIndex = 5;
            this.cbJeudi_FacClient.Text = "Jeudi";
            this.cbJeudi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbVendredi_FacClient
            // 
            this.cbVendredi_FacClient.AutoSize = true;
            this.cbVendredi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbVendredi_FacClient.Checked = true;
            this.cbVendredi_FacClient.Location = new System.Drawing.Point(375, 25);
            this.cbVendredi_FacClient.Name = "cbVendredi_FacClient";
            this.cbVendredi_FacClient.TabIndex = 6;
            this.cbVendredi_FacClient.Text = "Vendredi";
            this.cbVendredi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbSamedi_FacClient
            // 
            this.cbSamedi_FacClient.AutoSize = true;
            this.cbSamedi_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbSamedi_FacClient.Checked = true;
            this.cbSamedi_FacClient.Location = new System.Drawing.Point(465, 25);
            this.cbSamedi_FacClient.Name = "cbSamedi_FacClient";
            this.cbSamedi_FacClient.TabIndex = 7;
            this.cbSamedi_FacClient.Text = "Samedi";
            this.cbSamedi_FacClient.UseVisualStyleBackColor = true;
            // 
            // cbDimanche_FacClient
            // 
            this.cbDimanche_FacClient.AutoSize = true;
            this.cbDimanche_FacClient.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbDimanche_FacClient.Checked = true;
            this.cbDimanche_FacClient.Location = new System.Drawing.Point(555, 25);
            this.cbDimanche_FacClient.Name = "cbDimanche_FacClient";
            this.cbDimanche_FacClient.TabIndex = 8;
            this.cbDimanche_FacClient.Text = "Dimanche";
            this.cbDimanche_FacClient.UseVisualStyleBackColor = true;
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Location = new System.Drawing.Point(15, 58);
            this.label18.Name = "label18";
            this.label18.TabIndex = 9;
            this.label18.Text = "Heure :";
            // 
            // dtPicker_Tache_FacClient
            // 
            this.dtPicker_Tache_FacClient.CustomFormat = "HH:mm:ss";
            this.dtPicker_Tache_FacClient.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtPicker_Tache_FacClient.Location = new System.Drawing.Point(120, 55);
            this.dtPicker_Tache_FacClient.Name = "dtPicker_Tache_FacClient";
            this.dtPicker_Tache_FacClient.ShowUpDown = true;
            this.dtPicker_Tache_FacClient.Size = new System.Drawing.Size(100, 20);
            this.dtPicker_Tache_FacClient.TabIndex = 10;
            // 
            // buttonInstallTaskFacClient
            // 
            this.buttonInstallTaskFacClient.Location = new System.Drawing.Point(240, 53);
            this.buttonInstallTaskFacClient.Name = "buttonInstallTaskFacClient";
            this.buttonInstallTaskFacClient.Size = new System.Drawing.Size(230, 25);
            this.buttonInstallTaskFacClient.TabIndex = 11;
            this.buttonInstallTaskFacClient.Text = "Créer / mettre à jour la tâche";
            this.buttonInstallTaskFacClient.UseVisualStyleBackColor = true;
            this.buttonInstallTaskFacClient.Click += new System.EventHandler(this.buttonInstallTaskFacClient_Click);
            // 
            // btnShowTask_FacClient
            // 
            this.btnShowTask_FacClient.Location = new System.Drawing.Point(480, 53);
            this.btnShowTask_FacClient.Name = "btnShowTask_FacClient";
            this.btnShowTask_FacClient.Size = new System.Drawing.Size(200, 25);
            this.btnShowTask_FacClient.TabIndex = 12;
            this.btnShowTask_FacClient.Text = "Voir les tâches planifiées";
            this.btnShowTask_FacClient.UseVisualStyleBackColor = true;
            this.btnShowTask_FacClient.Visible = false;
            this.btnShowTask_FacClient.Click += new System.EventHandler(this.showTaskScheduler_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.lblLastRun_Tache_FacClient);
            this.panel1.Controls.Add(this.lblCreation_Tache_FacClient);
            this.panel1.Controls.Add(this.pictureBox5);
            this.panel1.Location = new System.Drawing.Point(15, 90);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(710, 42);
            this.panel1.TabIndex = 13;
            // 
            // pictureBox5
            // 
            this.pictureBox5.Image = System.Drawing.SystemIcons.Information.ToBitmap();
            this.pictureBox5.Location = new System.Drawing.Point(0, 4);
            this.pictureBox5.Name = "pictureBox5";
            this.pictureBox5.Size = new System.Drawing.Size(32, 32);
            this.pictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox5.TabIndex = 0;
            this.pictureBox5.TabStop = false;
            // 
            // lblCreation_Tache_FacClient
            // 
            this.lblCreation_Tache_FacClient.AutoSize = true;
            this.lblCreation_Tache_FacClient.Location = new System.Drawing.Point(40, 3);
            this.lblCreation_Tache_FacClient.Name = "lblCreation_Tache_FacClient";
            this.lblCreation_Tache_FacClient.TabIndex = 1;
            this.lblCreation_Tache_FacClient.Text = "Tâche enregistrée le : -";
            this.lblCreation_Tache_FacClient.Visible = false;
            // 
            // lblLastRun_Tache_FacClient
            // 
            this.lblLastRun_Tache_FacClient.AutoSize = true;
            this.lblLastRun_Tache_FacClient.Location = new System.Drawing.Point(40, 22);
            this.lblLastRun_Tache_FacClient.Name = "lblLastRun_Tache_FacClient";
            this.lblLastRun_Tache_FacClient.TabIndex = 2;
            this.lblLastRun_Tache_FacClient.Text = "Dernière exécution : -";
            this.lblLastRun_Tache_FacClient.Visible = false;
            // 
            // groupBox9
            // 
            this.groupBox9.Controls.Add(this.buttonOuvrirConfigFile);
            this.groupBox9.Controls.Add(this.txtCheminConfigFile);
            this.groupBox9.Controls.Add(this.label5);
            this.groupBox9.Controls.Add(this.rbFichierConf_Public);
            this.groupBox9.Controls.Add(this.rbFichierConf_Multiple);
            this.groupBox9.Controls.Add(this.label4);
            this.groupBox9.Location = new System.Drawing.Point(6, 6);
            this.groupBox9.Name = "groupBox9";
            this.groupBox9.Size = new System.Drawing.Size(756, 170);
            this.groupBox9.TabIndex = 0;
            this.groupBox9.Text = "Fichier de configuration";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(15, 25);
            this.label4.Name = "label4";
            this.label4.TabIndex = 0;
            this.label4.Text = "Emplacement du fichier de configuration :";
            // 
            // rbFichierConf_Multiple
            // 
            this.rbFichierConf_Multiple.AutoSize = true;
            this.rbFichierConf_Multiple.Checked = true;
            this.rbFichierConf_Multiple.Location = new System.Drawing.Point(15, 50);
            this.rbFichierConf_Multiple.Name = "rbFichierConf_Multiple";
            this.rbFichierConf_Multiple.TabIndex = 1;
            this.rbFichierConf_Multiple.TabStop = true;
            this.rbFichierConf_Multiple.Text = "Un fichier par utilisateur Windows";
            this.rbFichierConf_Multiple.UseVisualStyleBackColor = true;
            // 
            // rbFichierConf_Public
            // 
            this.rbFichierConf_Public.AutoSize = true;
            this.rbFichierConf_Public.Location = new System.Drawing.Point(15, 75);
            this.rbFichierConf_Public.Name = "rbFichierConf_Public";
            this.rbFichierConf_Public.TabIndex = 2;
            this.rbFichierConf_Public.TabStop = true;
            this.rbFichierConf_Public.Text = "Un fichier commun à tous les utilisateurs (C:\\Users\\Public\\LanteNo)";
            this.rbFichierConf_Public.UseVisualStyleBackColor = true;
            this.rbFichierConf_Public.CheckedChanged += new System.EventHandler(this.rbFichierConf_Public_CheckedChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(15, 113);
            this.label5.Name = "label5";
            this.label5.TabIndex = 3;
            this.label5.Text = "Fichier utilisé :";
            // 
            // txtCheminConfigFile
            // 
            this.txtCheminConfigFile.Location = new System.Drawing.Point(120, 110);
            this.txtCheminConfigFile.Name = "txtCheminConfigFile";
            this.txtCheminConfigFile.ReadOnly = true;
            this.txtCheminConfigFile.Size = new System.Drawing.Size(415, 20);
            this.txtCheminConfigFile.TabIndex = 4;
            // 
            // buttonOuvrirConfigFile
            // 
            this.buttonOuvrirConfigFile.Location = new System.Drawing.Point(541, 108);
            this.buttonOuvrirConfigFile.Name = "buttonOuvrirConfigFile";
            this.buttonOuvrirConfigFile.Size = new System.Drawing.Size(95, 23);
            this.buttonOuvrirConfigFile.TabIndex = 5;
            this.buttonOuvrirConfigFile.Text = "Ouvrir";
            this.buttonOuvrirConfigFile.UseVisualStyleBackColor = true;
            this.buttonOuvrirConfigFile.Click += new System.EventHandler(this.buttonOuvrirConfigFile_Click);
            // 
            // tabPage8
            // 
            this.tabPage8.Name = "tabPage8";
            this.tabPage8.UseVisualStyleBackColor = true;
            // 
            // WindowParametrage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 578);
            this.Controls.Add(this.buttonAnnuler);
            this.Controls.Add(this.buttonEnregistrer);
            this.Controls.Add(this.tabControlParametrage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "WindowParametrage";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "LanteNo - Paramétrage";
            this.Load += new System.EventHandler(this.WindowParametrage_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFolder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxExtension)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewExtension)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFoldersRetour)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_FacFourn_Folders)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView_FacClient_Folders)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).EndInit();
            this.groupBox9.ResumeLayout(false);
            this.groupBox9.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.groupBox12.ResumeLayout(false);
            this.groupBox12.PerformLayout();
            this.groupBox13.ResumeLayout(false);
            this.groupBox13.PerformLayout();
            this.groupBoxFacClient.ResumeLayout(false);
            this.groupBoxFacClient.PerformLayout();
            this.tabPage10.ResumeLayout(false);
            this.tabPage10.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.groupBox11.ResumeLayout(false);
            this.groupBox11.PerformLayout();
            this.groupBox10.ResumeLayout(false);
            this.groupBox10.PerformLayout();
            this.groupBoxFacFourn.ResumeLayout(false);
            this.groupBoxFacFourn.PerformLayout();
            this.tabPage7.ResumeLayout(false);
            this.tabPage7.PerformLayout();
            this.tabControlFactures.ResumeLayout(false);
            this.panelFichiersRetour.ResumeLayout(false);
            this.panelFichiersRetour.PerformLayout();
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            this.panelFichiersAllee.ResumeLayout(false);
            this.panelFichiersAllee.PerformLayout();
            this.groupBox7.ResumeLayout(false);
            this.groupBox7.PerformLayout();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.groupBox8.ResumeLayout(false);
            this.groupBox8.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.panelExtensions.ResumeLayout(false);
            this.panelExtensions.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.tabPage9.ResumeLayout(false);
            this.tabPage9.PerformLayout();
            this.tabPage6.ResumeLayout(false);
            this.tabPage6.PerformLayout();
            this.tabPage5.ResumeLayout(false);
            this.tabPage5.PerformLayout();
            this.tabPage4.ResumeLayout(false);
            this.tabPage4.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            this.tabPage3.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tabControlParametrage.ResumeLayout(false);
            this.ResumeLayout(false);
        }


        private System.Windows.Forms.Button buttonEnregistrer;
        private System.Windows.Forms.Button buttonAnnuler;
        private ToolTip toolTipPattern;
        private ToolTip toolTipExtension;
        private ToolTip toolTipRenommageEtDeplacement;
        private TabPage tabPage5;
        private GroupBox groupBox7;
        private Panel panelFichiersAllee;
        private Label labelCreationTaskAller;
        private PictureBox pictureBox3;
        private Label infoLastRunTaskAller;
        private DateTimePicker timePickerAller;
        private Button showTaskAller;
        private Button addTaskAller;
        private Label label7;
        private CheckBox cbSamediAller;
        private CheckBox cbDimancheAller;
        private CheckBox cbVendrediAller;
        private CheckBox cbLundiAller;
        private CheckBox cbJeudiAller;
        private CheckBox cbMercrediAller;
        private CheckBox cbMardiAller;
        private ComboBox comboBoxPeriodicite;
        private Label label6;
        private GroupBox groupBox6;
        private Panel panelFichiersRetour;
        private Label labelCreationTaskRetour;
        private PictureBox pictureBox2;
        private Label infoLastRunTaskRetour;
        private Label label13;
        private Button showTaskRetour;
        private CheckBox cbSamedi;
        private Button buttonAddTaskRetour;
        private CheckBox cbDimanche;
        private CheckBox cbVendredi;
        private CheckBox cbLundi;
        private CheckBox cbJeudi;
        private DateTimePicker timePickerTache;
        private CheckBox cbMercredi;
        private CheckBox cbMardi;
        private TabPage tabPage4;
        private Label label14;
        private GroupBox groupBox5;
        private Label labelAppaiarageUrl;
        private Label labelAppaiarageMail;
        private Label labelAppaiarageDateCreation;
        private Label label12;
        private Label label11;
        private Label label10;
        private PictureBox pictureBox1;
        private Label label8;
        private Label label9;
        private Button buttonInstallService;
        private TabPage tabPage3;
        private GroupBox groupBox4;
        private GroupBox groupBox8;
        private Label labelVideoDemo;
        private Label label15;
        private CheckBox checkBoxScrpitToExecute;
        private Button buttonParametrerScriptPostTeletran;
        private TextBox textBoxScriptPath;
        private CheckBox cbLancePostTeletrans;
        private Button buttonSelectScript;
        private Label label3;
        private Button btnDossierRetour;
        private DataGridView dataGridViewFoldersRetour;
        private System.Windows.Forms.Label label1;
        private ComboBox comboBoxTypeFichierRetour;
        private TextBox textBoxDossierRetour;
        private System.Windows.Forms.Button btnSelectFolderRetour;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label labelExtensionsToExclude;
        private System.Windows.Forms.Panel panelExtensions;
        private System.Windows.Forms.TextBox textBoxExtToAdd;
        private System.Windows.Forms.Button buttonAddExt;
        private System.Windows.Forms.DataGridView dataGridViewExtension;
        private System.Windows.Forms.DataGridViewTextBoxColumn Extension;
        private System.Windows.Forms.DataGridViewImageColumn Suppression;
        private System.Windows.Forms.PictureBox pictureBoxExtension;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.CheckBox checkBoxExtension;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.TextBox textBoxFolderToAdd;
        private System.Windows.Forms.Button buttonAddFolder;
        private System.Windows.Forms.DataGridView dataGridViewFolder;
        private System.Windows.Forms.Button buttonSelectFolderToAdd;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buttonSelectionDeplacement;
        private System.Windows.Forms.TextBox textboxDossierDeplacement;
        private System.Windows.Forms.RadioButton radioButtonDeplacer;
        private System.Windows.Forms.RadioButton radioButtonDateBak;
        private System.Windows.Forms.RadioButton radioButtonSuppression;
        private TabControl tabControlParametrage;
        private TabPage tabPage6;
        private TabControl tabControlFactures;
        private TabPage tabPage7;
        private GroupBox groupBox10;
        private Button btn_FacFourn_ParcourirDeplace;
        private TextBox tb_FacFourn_DeplacePath;
        private RadioButton rBtn_FacFourn_TraiteeDate_Deplace;
        private RadioButton rBtn_FacFourn_DirDone;
        private RadioButton rBtn_FacFourn_Suppression;
        private GroupBox groupBoxFacFourn;
        private TextBox tb_FacFourn_FolderPath;
        private Button btn_FacFourn_AddFolder;
        private DataGridView dataGridView_FacFourn_Folders;
        private Button btn__FacFourn_ParcourirFolder;
        private System.Windows.Forms.TabPage tabPage8;
        private System.Windows.Forms.TabPage tabPage9;
        private System.Windows.Forms.GroupBox groupBox9;
        private Button buttonOuvrirConfigFile;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox txtCheminConfigFile;
        private GroupBox groupBox11;
        private Panel panel2;
        private Label lblCreation_Tache_FacFourn;
        private Label lblLastRun_Tache_FacFourn;
        private DateTimePicker dtPicker_Tache_FacFourn;
        private Button btnShowTask_FacFourn;
        private Button buttonInstallTaskFacFourn;
        private Label label19;
        private CheckBox cbSamedi_FacFourn;
        private CheckBox cbDimanche_FacFourn;
        private CheckBox cbVendredi_FacFourn;
        private CheckBox cbLundi_FacFourn;
        private CheckBox cbJeudi_FacFourn;
        private CheckBox cbMercredi_FacFourn;
        private CheckBox cbMardi_FacFourn;
        private ComboBox comboBoxPeriodicite_FacFourn;
        private Label label20;
        private PictureBox pictureBox4;
        private RadioButton rbFichierConf_Multiple;
        private RadioButton rbFichierConf_Public;
        private System.Windows.Forms.TabPage tabPage10;
        private GroupBox groupBoxFacClient;
        private TextBox tb_FacClient_FolderPath;
        private Button btn_FacClient_AddFolder;
        private DataGridView dataGridView_FacClient_Folders;
        private Button btn__FacClient_ParcourirFolder;
        private GroupBox groupBox13;
        private Button btn_FacClient_ParcourirDeplace;
        private TextBox tb_FacClient_DeplacePath;
        private RadioButton rBtn_FacClient_TraiteeDate_Deplace;
        private RadioButton rBtn_FacClient_DirDone;
        private RadioButton rBtn_FacClient_Suppression;
        private GroupBox groupBox12;
        private Panel panel1;
        private PictureBox pictureBox5;
        private Label lblCreation_Tache_FacClient;
        private Label lblLastRun_Tache_FacClient;
        private DateTimePicker dtPicker_Tache_FacClient;
        private Button btnShowTask_FacClient;
        private Button buttonInstallTaskFacClient;
        private Label label18;
        private CheckBox cbSamedi_FacClient;
        private CheckBox cbDimanche_FacClient;
        private CheckBox cbVendredi_FacClient;
        private CheckBox cbLundi_FacClient;
        private CheckBox cbJeudi_FacClient;
        private CheckBox cbMercredi_FacClient;
        private CheckBox cbMardi_FacClient;
        private ComboBox comboBoxPeriodicite_FacClient;
        private Label label21;
    }
}
