using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using LanteNoDll;
using System.Timers;
using System.Diagnostics;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Net.Mail;

namespace LanteNo
{
    public class WindowHelp : Form
    {
        private IContainer components;
        private Label labelTitle;
        private Label labelDate;
        private Button buttonLog;
        

        public WindowHelp()
        {
            this.InitializeComponent();       
            // Replaces the designer's placeholder date at run time; Application.ProductVersion
            // comes from the assembly's version attributes.
            this.labelDate.Text = "© " + DateTime.Now.Year.ToString() + " Exemple SA " + System.Environment.NewLine + "version " + Application.ProductVersion;
        }

        private void buttonLog_Click(object sender, EventArgs e)
        {
            // Process.Start hands PATH_LOG to the shell, which opens it with its associated
            // program.
            System.Diagnostics.Process.Start(LanteNoLogger.MyLogger.PATH_LOG);
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowHelp));
            this.labelTitle = new System.Windows.Forms.Label();
            this.labelDate = new System.Windows.Forms.Label();
            this.buttonLog = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.labelTitle.AutoSize = true;
            this.labelTitle.Font = new System.Drawing.Font("Open Sans Light", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTitle.Location = new System.Drawing.Point(81, 59);
            this.labelTitle.Name = "labelTitle";
            this.labelTitle.Size = new System.Drawing.Size(130, 25);
            this.labelTitle.TabIndex = 0;
            this.labelTitle.Text = "Suite Uploader";
            this.labelTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.labelDate.Font = new System.Drawing.Font("Open Sans Light", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDate.Location = new System.Drawing.Point(12, 87);
            this.labelDate.Margin = new System.Windows.Forms.Padding(3, 10, 3, 0);
            this.labelDate.Name = "labelDate";
            this.labelDate.Size = new System.Drawing.Size(260, 26);
            this.labelDate.TabIndex = 1;
            this.labelDate.Text = "01/01/2000";
            this.labelDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.buttonLog.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonLog.Location = new System.Drawing.Point(106, 135);
            this.buttonLog.Name = "buttonLog";
            this.buttonLog.Size = new System.Drawing.Size(73, 23);
            this.buttonLog.TabIndex = 2;
            this.buttonLog.Text = "Logs";
            this.buttonLog.UseVisualStyleBackColor = true;
            this.buttonLog.Click += new System.EventHandler(this.buttonLog_Click);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.Controls.Add(this.buttonLog);
            this.Controls.Add(this.labelDate);
            this.Controls.Add(this.labelTitle);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WindowHelp";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "About";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
