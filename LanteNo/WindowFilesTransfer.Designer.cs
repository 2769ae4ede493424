namespace LanteNo
{
    partial class WindowFilesTransfer
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowFilesTransfer));
            this.progressBarTranfer = new System.Windows.Forms.ProgressBar();
            this.labelProgressBar = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.buttonSynchroniser = new System.Windows.Forms.Button();
            this.dataGridViewFilesToSync = new System.Windows.Forms.DataGridView();
            this.buttonCloseWin = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFilesToSync)).BeginInit();
            this.SuspendLayout();
            // 
            // progressBarTranfer
            // 
            this.progressBarTranfer.Location = new System.Drawing.Point(22, 187);
            this.progressBarTranfer.Name = "progressBarTranfer";
            this.progressBarTranfer.Size = new System.Drawing.Size(446, 28);
            this.progressBarTranfer.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.progressBarTranfer.TabIndex = 0;
            // 
            // labelProgressBar
            // 
            this.labelProgressBar.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.labelProgressBar.Font = new System.Drawing.Font("Open Sans", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelProgressBar.Location = new System.Drawing.Point(22, 16);
            this.labelProgressBar.Name = "labelProgressBar";
            this.labelProgressBar.Size = new System.Drawing.Size(446, 168);
            this.labelProgressBar.TabIndex = 1;
            this.labelProgressBar.Text = "Compression en cours, veuillez patienter...";
            this.labelProgressBar.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // pictureBox1
            // 
            this.pictureBox1.ErrorImage = global::LanteNo.Properties.Resources.zip_icon;
            this.pictureBox1.Image = global::LanteNo.Properties.Resources.zip_icon;
            this.pictureBox1.InitialImage = ((System.Drawing.Image)(resources.GetObject("pictureBox1.InitialImage")));
            this.pictureBox1.Location = new System.Drawing.Point(489, 16);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(128, 128);
            this.pictureBox1.TabIndex = 2;
            this.pictureBox1.TabStop = false;
            // 
            // buttonSynchroniser
            // 
            this.buttonSynchroniser.Location = new System.Drawing.Point(396, 246);
            this.buttonSynchroniser.Name = "buttonSynchroniser";
            this.buttonSynchroniser.Size = new System.Drawing.Size(120, 28);
            this.buttonSynchroniser.TabIndex = 3;
            this.buttonSynchroniser.Text = "Synchroniser";
            this.buttonSynchroniser.UseVisualStyleBackColor = true;
            this.buttonSynchroniser.Click += new System.EventHandler(this.buttonSynchroniser_Click);
            // 
            // dataGridViewFilesToSync
            // 
            this.dataGridViewFilesToSync.AllowUserToAddRows = false;
            this.dataGridViewFilesToSync.AllowUserToOrderColumns = true;
            this.dataGridViewFilesToSync.AllowUserToResizeRows = false;
            this.dataGridViewFilesToSync.BackgroundColor = System.Drawing.Color.White;
            this.dataGridViewFilesToSync.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dataGridViewFilesToSync.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dataGridViewFilesToSync.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewFilesToSync.GridColor = System.Drawing.Color.White;
            this.dataGridViewFilesToSync.Location = new System.Drawing.Point(12, 12);
            this.dataGridViewFilesToSync.MultiSelect = false;
            this.dataGridViewFilesToSync.Name = "dataGridViewFilesToSync";
            this.dataGridViewFilesToSync.ReadOnly = true;
            this.dataGridViewFilesToSync.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewFilesToSync.Size = new System.Drawing.Size(630, 217);
            this.dataGridViewFilesToSync.TabIndex = 4;
            this.dataGridViewFilesToSync.Visible = false;
            this.dataGridViewFilesToSync.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFilesToSync_CellClick);
            this.dataGridViewFilesToSync.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFilesToSync_CellMouseEnter);
            // 
            // buttonCloseWin
            // 
            this.buttonCloseWin.Location = new System.Drawing.Point(522, 246);
            this.buttonCloseWin.Name = "buttonCloseWin";
            this.buttonCloseWin.Size = new System.Drawing.Size(120, 28);
            this.buttonCloseWin.TabIndex = 5;
            this.buttonCloseWin.Text = "Annuler";
            this.buttonCloseWin.UseVisualStyleBackColor = true;
            this.buttonCloseWin.Click += new System.EventHandler(this.buttonCloseWin_Click);
            // 
            // WindowFilesTransfer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(654, 286);
            this.ControlBox = false;
            this.Controls.Add(this.buttonCloseWin);
            this.Controls.Add(this.dataGridViewFilesToSync);
            this.Controls.Add(this.buttonSynchroniser);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.labelProgressBar);
            this.Controls.Add(this.progressBarTranfer);
            this.Font = new System.Drawing.Font("Open Sans", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WindowFilesTransfer";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Synchronisation des fichiers";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFilesToSync)).EndInit();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ProgressBar progressBarTranfer;
        private System.Windows.Forms.Label labelProgressBar;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Button buttonSynchroniser;
        private System.Windows.Forms.DataGridView dataGridViewFilesToSync;
        private System.Windows.Forms.Button buttonCloseWin;
    }
}
