/*
 * Dialog that asks which account a scheduled task runs under and returns the choice as a
 * UserTaskCredentials. The constructor pre-fills the domain and user boxes from the name it
 * receives. The OK and Cancel buttons set the form's DialogResult, and GetCredentials reads the
 * controls only after an OK. Toggling the Windows-account radio enables or disables the three text
 * boxes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace LanteNo
{
    /// <summary>
    /// Account under which a scheduled task is registered.
    /// </summary>
    public enum TypeUserTask
    {
        USER_WINDOW,
        LOCAL_SYSTEM
    }

    /// <summary>
    /// Credentials chosen in WindowLogin.
    /// </summary>
    public class UserTaskCredentials
    {
        public TypeUserTask TypeInstall { get; set; }
        public string Username { get; set; }
        public string Domain { get; set; }
        public string Password { get; set; }
    }

    /// <summary>
    /// Asks which account runs a scheduled task: a Windows account (user, domain, password) or the
    /// local-system account. The current user name comes in as "DOMAIN.user".
    /// </summary>
    public class WindowLogin : Form
    {
        private RadioButton radioUserWindow;
        private RadioButton radioLocalSystem;
        private TextBox textBoxUsername;
        private TextBox textBoxDomain;
        private TextBox textBoxPassword;
        private Button buttonOk;
        private Button buttonCancel;

        public WindowLogin(string currentUser)
        {
            InitializeComponent();
            // Splits at the first dot: "CORP.jdoe" gives domain "CORP" and user "jdoe". With no
            // dot, or a dot at index 0 as in ".jdoe", the whole string becomes the user name and
            // the domain falls back to Environment.UserDomainName.
            int dot = currentUser.IndexOf('.');
            textBoxDomain.Text = dot > 0 ? currentUser.Substring(0, dot) : Environment.UserDomainName;
            textBoxUsername.Text = dot > 0 ? currentUser.Substring(dot + 1) : currentUser;
        }

        /// <summary>
        /// Null when the window was cancelled or closed.
        /// </summary>
        public UserTaskCredentials GetCredentials()
        {
            // Closing with the title-bar button or the Cancel button leaves a result other than
            // OK, so the caller gets null.
            if (DialogResult != DialogResult.OK)
                return null;

            // The local-system choice carries no user name, domain or password; those properties
            // stay null.
            if (radioLocalSystem.Checked)
                return new UserTaskCredentials { TypeInstall = TypeUserTask.LOCAL_SYSTEM };

            return new UserTaskCredentials
            {
                TypeInstall = TypeUserTask.USER_WINDOW,
                Username = textBoxUsername.Text,
                Domain = textBoxDomain.Text,
                Password = textBoxPassword.Text
            };
        }

        private void radioUserWindow_CheckedChanged(object sender, EventArgs e)
        {
            // Both radios sit in the same container, so choosing local system unchecks
            // radioUserWindow and fires this handler. That greys out all three boxes.
            textBoxUsername.Enabled = textBoxDomain.Enabled = textBoxPassword.Enabled = radioUserWindow.Checked;
        }

        private void InitializeComponent()
        {
            this.radioUserWindow = new RadioButton { Name = "radioUserWindow", Text = "Compte Windows", Location = new Point(12, 12), AutoSize = true, Checked = true };
            this.radioLocalSystem = new RadioButton { Name = "radioLocalSystem", Text = "Compte système local (LOCAL SYSTEM)", Location = new Point(12, 130), AutoSize = true };
            this.textBoxUsername = new TextBox { Name = "textBoxUsername", Location = new Point(120, 40), Size = new Size(200, 20) };
            this.textBoxDomain = new TextBox { Name = "textBoxDomain", Location = new Point(120, 70), Size = new Size(200, 20) };
            this.textBoxPassword = new TextBox { Name = "textBoxPassword", Location = new Point(120, 100), Size = new Size(200, 20), UseSystemPasswordChar = true };
            this.buttonOk = new Button { Name = "buttonOk", Text = "Valider", Location = new Point(164, 165), DialogResult = DialogResult.OK };
            this.buttonCancel = new Button { Name = "buttonCancel", Text = "Annuler", Location = new Point(245, 165), DialogResult = DialogResult.Cancel };
            this.radioUserWindow.CheckedChanged += new EventHandler(this.radioUserWindow_CheckedChanged);
            this.Controls.Add(new Label { Text = "Utilisateur", Location = new Point(30, 43), AutoSize = true });
            this.Controls.Add(new Label { Text = "Domaine", Location = new Point(30, 73), AutoSize = true });
            this.Controls.Add(new Label { Text = "Mot de passe", Location = new Point(30, 103), AutoSize = true });
            this.Controls.AddRange(new Control[] { radioUserWindow, textBoxUsername, textBoxDomain, textBoxPassword, radioLocalSystem, buttonOk, buttonCancel });
            this.AcceptButton = buttonOk;
            this.CancelButton = buttonCancel;
            this.ClientSize = new Size(335, 200);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "WindowLogin";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Compte d'exécution de la tâche";
        }
    }
}
