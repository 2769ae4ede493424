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
            foreach (DataRow x in tableFoldersAller.Rows)
            {

                folders.Add(new LanteNoDll.Models.InfoFolder((string)x[0], (string)x[1], (int)x[2], "*.*"));
            }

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

        private System.Windows.Forms.Button button2;
        private System.Windows.Forms.Button button3;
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
        private Button button4;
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
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buttonSelectionDeplacement;
        private System.Windows.Forms.TextBox textboxDossierDeplacement;
        private System.Windows.Forms.RadioButton radioButtonDeplacer;
        private System.Windows.Forms.RadioButton radioButtonDateBak;
        private System.Windows.Forms.RadioButton radioButtonSuppression;
        private TabControl tabControl1;
        private TabPage tabPage6;
        private TabControl tabControl2;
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
        private Button button5;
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
        private ComboBox comboBox1;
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
        private Button button7;
        private Label label18;
        private CheckBox cbSamedi_FacClient;
        private CheckBox cbDimanche_FacClient;
        private CheckBox cbVendredi_FacClient;
        private CheckBox cbLundi_FacClient;
        private CheckBox cbJeudi_FacClient;
        private CheckBox cbMercredi_FacClient;
        private CheckBox cbMardi_FacClient;
        private ComboBox comboBox2;
        private Label label21;
    }
}
