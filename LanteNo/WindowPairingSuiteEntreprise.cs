/*
 * Runs a pairing sequence inside a Windows Forms dialog. The constructor saves the server URL,
 * user email and a timestamp to GlobalSettings, then starts an async routine. That routine checks
 * for the client RSA keys on a pool thread and creates them if they are missing. It encrypts four
 * machine fields with a new AES key, wraps the key with the other RSA manager, signs the OS
 * version, and writes everything into jsonInfo. A one-second timer then counts down to close the
 * form. Errors are logged and shown in the label, leaving a plain close button.
 */
using Newtonsoft.Json.Linq;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using LanteNoDll;

namespace LanteNo
{
    /// <summary>
    /// Pairing dialog: checks or creates the client RSA keys, encrypts machine details into
    /// jsonInfo, then closes itself after a countdown.
    /// </summary>
    public class WindowPairingSuiteEntreprise : Form
    {
        public string publicKey;
        private Timer timer;
        /// <summary>
        /// Countdown value shown on the button; set to 5 in the constructor and lowered by one on
        /// each timer tick.
        /// </summary>
        private int nbSeconds;
        /// <summary>
        /// After a successful run it holds six string fields: key, osversion, username,
        /// machinename, publickey and signature.
        /// </summary>
        public JObject jsonInfo;
        private IContainer components;
        private ProgressBar progressBarAppairage;
        private PictureBox pictureBox1;
        private Label labelAppairage;
        private Button buttonClose;

        /// <summary>
        /// Both arguments default to empty strings and are saved as given, along with a pairing
        /// timestamp.
        /// </summary>
        public WindowPairingSuiteEntreprise(string urlSeo = "", string userSeo = "")
        {
            this.InitializeComponent();
            this.nbSeconds = 5;
            this.jsonInfo = new JObject();

            // The button stays hidden until the work ends, and the first tick replaces this text
            // with the countdown label.
            this.buttonClose.Text = "Fermer (" + nbSeconds.ToString() + ")";
            this.buttonClose.Visible = false;

            // This call returns at its first await, so the settings below are written before key
            // checking or encryption has finished.
            CallGenerateRsaKey();

            GlobalSettings.UrlServerSeo = urlSeo;
            GlobalSettings.EmailUserSeo = userSeo;
            GlobalSettings.DateCreationAppairage = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss");
            GlobalSettings.UpdateConfigFile();
        }

        /// <summary>
        /// Takes at least about 2 s when keys exist (check plus pause) and 3 s when they must be
        /// created.
        /// </summary>
        private async void CallGenerateRsaKey()
        {
            // Because the method is async void, exceptions from key handling or encryption never
            // reach the constructor; this catch is the only place they are handled.
            try
            {
                // The await resumes on the UI thread through the Windows Forms synchronization
                // context, so the label can be updated directly afterwards.
                bool keysExists = await VerifyRsaKeysAsync();
                if (keysExists)
                {
                    this.labelAppairage.Text = "Certificats déjà créés...";
                }
                else
                {
                    this.labelAppairage.Text = "Certificats en cours de création...";
                    await GenerateRsaKeyAsync();
                    this.labelAppairage.Text = "Certificats créé avec succès...";
                }

                // Keeps the certificate status message on screen for a second before it is
                // replaced.
                await System.Threading.Tasks.Task.Delay(1000);
                this.labelAppairage.Text = "Chiffrement des données...";

                LanteNoLogger.MyLogger.Info("Generation AES key..");
                // A fresh AES key for each pairing; it leaves this method only in RSA-encrypted form,
                // under "key".
                byte[] key = AesManager.GenerateKey();

                LanteNoLogger.MyLogger.Info("Encrypting AES key..");
                // Encrypt returns a string, which is stored below as is apart from the '+'
                // replacement.
                string encryptedKey = RsaSuiteEntrepriseCertificateManager.Encrypt(key);

                string osVersion = Environment.OSVersion.ToString();
                string userName = Environment.UserName;
                string machineName = Environment.MachineName;
                string clientPublicKey = RsaClientCertificateManager.ExportPublicKeyBase64();

                LanteNoLogger.MyLogger.Info("Encrypting data with AES..");


                byte[] encryptedVersion = AesManager.EncryptStringToBytes_AesManaged(osVersion, key);
                byte[] encryptedUserName = AesManager.EncryptStringToBytes_AesManaged(userName, key);
                byte[] encryptedMachineName = AesManager.EncryptStringToBytes_AesManaged(machineName, key);
                byte[] encryptedPublicKey = AesManager.EncryptStringToBytes_AesManaged(clientPublicKey, key);
                // The signature covers only the plain OS version string, not the other fields.
                byte[] signature = RsaClientCertificateManager.GetSignature(osVersion);
            

                LanteNoLogger.MyLogger.Info("Sending encrypted data..");

                // Every '+' in the Base64 text becomes a space, so a reader must turn spaces back into
                // '+' before decoding.
                this.jsonInfo["key"] = encryptedKey.Replace("+", " ");
                this.jsonInfo["osversion"] = Convert.ToBase64String(encryptedVersion).Replace("+", " ");
                this.jsonInfo["username"] = Convert.ToBase64String(encryptedUserName).Replace("+", " ");
                this.jsonInfo["machinename"] = Convert.ToBase64String(encryptedMachineName).Replace("+", " ");
                this.jsonInfo["publickey"] = Convert.ToBase64String(encryptedPublicKey).Replace("+", " ");
                this.jsonInfo["signature"] = Convert.ToBase64String(signature).Replace("+", " ");


                this.labelAppairage.Text = "Données prêtes à être envoyées.";
                // Switching from Marquee to Blocks makes Value = 100 show as a full bar instead of
                // the moving animation.
                this.progressBarAppairage.Style = ProgressBarStyle.Blocks;
                this.progressBarAppairage.Value = 100;
            

                // jsonInfo is complete only from here; code reading it earlier may find some or all
                // fields missing.
                this.buttonClose.Visible = true;
                this.timer = new Timer();
                // The timer is created only on success, so on the error path it stays null.
                this.timer.Tick += new EventHandler(timerProcessor);
                // Ticks once a second starting from nbSeconds = 5, so the button shows 4, 3, 2, 1 and
                // the form closes on the fifth tick.
                this.timer.Interval = 1000;
                this.timer.Start();
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.Error(ex);
                // On failure no countdown starts; the form closes only when the user clicks the
                // button, which now reads "Fermer".
                this.labelAppairage.Text = "Appairage impossible (voir le journal).";
                this.buttonClose.Text = "Fermer";
                this.buttonClose.Visible = true;
            }
        }

        private System.Threading.Tasks.Task<bool> VerifyRsaKeysAsync()
        {
            // Runs the existence check on a pool thread, and the returned task completes with its
            // result.
            return System.Threading.Tasks.Task.Factory.StartNew(() =>
            {
                // The pause runs on a pool thread, so the dialog stays responsive while the status
                // label is visible.
                System.Threading.Thread.Sleep(1000);
                return RsaClientCertificateManager.DoesPublicKeyExists();
            });

        }

        /// <summary>
        /// The task's "OK" result is not read by CallGenerateRsaKey, which only awaits completion.
        /// </summary>
        private System.Threading.Tasks.Task<string> GenerateRsaKeyAsync()
        {
            return System.Threading.Tasks.Task.Factory.StartNew(() =>
            {
                System.Threading.Thread.Sleep(1000);
                RsaClientCertificateManager.GenerateRsaKey();
                return "OK";
            });
        }

        private void timerProcessor(object obj, EventArgs args)
        {
            this.nbSeconds = this.nbSeconds - 1;

            // Stopped while the handler runs and re-enabled only while the countdown continues, so
            // ticks never overlap.
            this.timer.Stop();
            // An equality test is enough because only this handler lowers nbSeconds, and ticks
            // cannot overlap.
            if(this.nbSeconds == 0)
            {
                // Disposed before Close so the timer cannot fire again on a closed form.
                this.timer.Dispose();
                this.Close();
                return;
            }
            this.buttonClose.Text = "Lancer appairage (" + this.nbSeconds.ToString() + ")";
            // Restarts the timer for the next one-second step.
            this.timer.Enabled = true;
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            // The ?. skips disposal when the timer was never created, as on the error path.
            this.timer?.Dispose();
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
        /// Builds the four controls. The progress bar starts in Marquee style, and ControlBox =
        /// false removes the title-bar buttons, leaving buttonClose as the on-screen way to close.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowPairingSuiteEntreprise));
            this.progressBarAppairage = new System.Windows.Forms.ProgressBar();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.labelAppairage = new System.Windows.Forms.Label();
            this.buttonClose = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            this.progressBarAppairage.Location = new System.Drawing.Point(187, 132);
            this.progressBarAppairage.Name = "progressBarAppairage";
            this.progressBarAppairage.Size = new System.Drawing.Size(268, 28);
            this.progressBarAppairage.Step = 25;
            this.progressBarAppairage.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.progressBarAppairage.TabIndex = 0;
            this.pictureBox1.Image = global::LanteNo.Properties.Resources.certificate_icon;
            this.pictureBox1.Location = new System.Drawing.Point(12, 12);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(149, 148);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBox1.TabIndex = 1;
            this.pictureBox1.TabStop = false;
            this.labelAppairage.AutoSize = true;
            this.labelAppairage.Font = new System.Drawing.Font("Open Sans", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAppairage.Location = new System.Drawing.Point(184, 112);
            this.labelAppairage.Name = "labelAppairage";
            this.labelAppairage.Size = new System.Drawing.Size(198, 17);
            this.labelAppairage.TabIndex = 2;
            this.labelAppairage.Text = "Création de certificats en cours...";
            this.buttonClose.Location = new System.Drawing.Point(300, 183);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(155, 28);
            this.buttonClose.TabIndex = 3;
            this.buttonClose.Text = "Lancer appairage";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(467, 221);
            this.ControlBox = false;
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.labelAppairage);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.progressBarAppairage);
            this.Font = new System.Drawing.Font("Open Sans", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WindowPairingSuiteEntreprise";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Appairage";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
