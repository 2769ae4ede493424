/*
 * Shows a dialog whose button starts an external service installer executable, unless a service
 * named "ServiceLanteNo" already exists. The window then closes. Launch failures are logged and
 * shown in a message box before it closes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace LanteNo
{
    public class WindowServiceInstaller : Form
    {
        private IContainer components;
        private Button buttonInstallService;
        private Label label1;
        private Label label2;
        private PictureBox pictureBox1;

        public WindowServiceInstaller()
        {         
            InitializeComponent();
        }

        /// <summary>
        /// Wired to Load in InitializeComponent; with an empty body, loading the form has no side
        /// effects.
        /// </summary>
        private void WindowServiceInstaller_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Does nothing and leaves the window open when the "ServiceLanteNo" service already
        /// exists.
        /// </summary>
        private void buttonInstallService_Click(object sender, EventArgs e)
        {
            LanteNoLogger.MyLogger.Info("Executing service installer...");
            if (Utils.DoesServiceExist("ServiceLanteNo"))
            {
                LanteNoLogger.MyLogger.Info("The service is already installed");
                return;
            }
            try
            {
                // A relative name, so which file starts depends on the working directory and
                // search path.
                System.Diagnostics.Process.Start("LanteNoServiceInstaller.exe");              
            }
            catch(Exception ex)
            {
                // Reached when the process cannot be started, for example when the executable is
                // not found.
                LanteNoLogger.MyLogger.Error(ex);
                MessageBox.Show("Une erreur s'est produite : " + ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Reached even when the launch failed, once that error has been shown.
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the install button, the two text labels and the picture, and wires the Click
        /// and Load handlers.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowServiceInstaller));
            this.buttonInstallService = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            this.buttonInstallService.Image = global::LanteNo.Properties.Resources.shield;
            this.buttonInstallService.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.buttonInstallService.Location = new System.Drawing.Point(104, 185);
            this.buttonInstallService.Name = "buttonInstallService";
            this.buttonInstallService.Padding = new System.Windows.Forms.Padding(23, 0, 0, 0);
            this.buttonInstallService.Size = new System.Drawing.Size(175, 31);
            this.buttonInstallService.TabIndex = 0;
            this.buttonInstallService.Text = "Installation service";
            this.buttonInstallService.UseVisualStyleBackColor = true;
            this.buttonInstallService.Click += new System.EventHandler(this.buttonInstallService_Click);
            this.label1.Location = new System.Drawing.Point(177, 35);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(184, 121);
            this.label1.TabIndex = 1;
            this.label1.Text = "Le service permettra d'analyser les répertoires paramétrés et transmettre automatiquement les nouveaux flux votre solution sur afin de pouvoir les signer, valider et envoyer.";
            this.label2.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.label2.Location = new System.Drawing.Point(12, 220);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(349, 21);
            this.label2.TabIndex = 2;
            this.label2.Text = "L'installation requiert les droits d'administrateur.";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.pictureBox1.Image = global::LanteNo.Properties.Resources.computer;
            this.pictureBox1.Location = new System.Drawing.Point(24, 22);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(135, 134);
            this.pictureBox1.TabIndex = 3;
            this.pictureBox1.TabStop = false;
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(373, 260);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonInstallService);
            this.Font = new System.Drawing.Font("Open Sans", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WindowServiceInstaller";
            this.Text = "Installation du service LanteNo";
            this.Load += new System.EventHandler(this.WindowServiceInstaller_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
