<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.dataGridViewFolder = New System.Windows.Forms.DataGridView()
        Me.sbEnregistrer = New System.Windows.Forms.Button()
        Me.sbQuitter = New System.Windows.Forms.Button()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.tabPageSimple = New System.Windows.Forms.TabPage()
        Me.ModeSimple_chkModeSimple = New System.Windows.Forms.CheckBox()
        Me.ModeSimple_panel = New System.Windows.Forms.Panel()
        Me.Decoup_chkDecouperLesFichiers = New System.Windows.Forms.RadioButton()
        Me.ModeSimple_sbFichierScript = New System.Windows.Forms.Button()
        Me.Dupli_chkDupliquer = New System.Windows.Forms.RadioButton()
        Me.ModeSimple_txtCheminCompletScript = New System.Windows.Forms.TextBox()
        Me.ModeSimple_chkExecuterScript = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Decoup_ConserverFichierOrigine = New System.Windows.Forms.CheckBox()
        Me.Decoup_sbSupprimer = New System.Windows.Forms.Button()
        Me.Decoup_txtExtension = New System.Windows.Forms.TextBox()
        Me.Decoup_btnAddFolder = New System.Windows.Forms.Button()
        Me.Decoup_chkModifierExtensionFichiersDecoupes = New System.Windows.Forms.CheckBox()
        Me.tabPagePerso = New System.Windows.Forms.TabPage()
        Me.sbPrioriteDown = New System.Windows.Forms.Button()
        Me.sbPrioriteUp = New System.Windows.Forms.Button()
        Me.Perso_sbAdd = New System.Windows.Forms.Button()
        Me.Perso_sbSupprimer = New System.Windows.Forms.Button()
        Me.Perso_sbModifier = New System.Windows.Forms.Button()
        Me.Perso_dgv = New System.Windows.Forms.DataGridView()
        Me.colPriorite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.sbRefreshLogs = New System.Windows.Forms.Button()
        Me.sbParcourirFichierTest = New System.Windows.Forms.Button()
        Me.rtbLogs = New System.Windows.Forms.RichTextBox()
        Me.sbPurger = New System.Windows.Forms.Button()
        Me.sbTester = New System.Windows.Forms.Button()
        Me.txtNomFichierTest = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tabPageListesComptes = New System.Windows.Forms.TabPage()
        Me.ListeCompte_sbAjouter = New System.Windows.Forms.Button()
        Me.ListeCompte_sbSupprimer = New System.Windows.Forms.Button()
        Me.ListeCompte_sbModifier = New System.Windows.Forms.Button()
        Me.ListeCompte_dgv = New System.Windows.Forms.DataGridView()
        Me.colNom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComptes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageScanFolders = New System.Windows.Forms.TabPage()
        Me.ScanFolder_txtExtensionToScan = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ScanFolder_txtSuffixeFichiersDecoupes = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ScanFolder_sbRemove = New System.Windows.Forms.Button()
        Me.ScanFolder_lbListeDossiers = New System.Windows.Forms.ListBox()
        Me.ScanFolder_sbAdd = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPageDivers = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.divers_txtNouvelleExtension = New System.Windows.Forms.TextBox()
        Me.divers_cbModifierExtension = New System.Windows.Forms.CheckBox()
        Me.divers_sbChangeDossier = New System.Windows.Forms.Button()
        Me.divers_txtNouveauDossier = New System.Windows.Forms.TextBox()
        Me.divers_cbDeplacerDossier = New System.Windows.Forms.CheckBox()
        Me.divers_rbNePasHorodaterNiSupprimer = New System.Windows.Forms.RadioButton()
        Me.divers_rbHorodaterFichier = New System.Windows.Forms.RadioButton()
        Me.divers_rbSupprimerFichier = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.dataGridViewFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.tabPageSimple.SuspendLayout()
        Me.ModeSimple_panel.SuspendLayout()
        Me.tabPagePerso.SuspendLayout()
        CType(Me.Perso_dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.tabPageListesComptes.SuspendLayout()
        CType(Me.ListeCompte_dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageScanFolders.SuspendLayout()
        Me.TabPageDivers.SuspendLayout()
        Me.SuspendLayout()
        '
        'dataGridViewFolder
        '
        Me.dataGridViewFolder.AllowUserToAddRows = False
        Me.dataGridViewFolder.AllowUserToResizeColumns = False
        Me.dataGridViewFolder.AllowUserToResizeRows = False
        Me.dataGridViewFolder.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dataGridViewFolder.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dataGridViewFolder.BackgroundColor = System.Drawing.Color.White
        Me.dataGridViewFolder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dataGridViewFolder.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridViewFolder.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dataGridViewFolder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridViewFolder.DefaultCellStyle = DataGridViewCellStyle2
        Me.dataGridViewFolder.Location = New System.Drawing.Point(13, 179)
        Me.dataGridViewFolder.Name = "dataGridViewFolder"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridViewFolder.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dataGridViewFolder.RowHeadersWidth = 51
        Me.dataGridViewFolder.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridViewFolder.Size = New System.Drawing.Size(818, 171)
        Me.dataGridViewFolder.TabIndex = 20
        Me.dataGridViewFolder.VirtualMode = True
        '
        'sbEnregistrer
        '
        Me.sbEnregistrer.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.sbEnregistrer.Location = New System.Drawing.Point(839, 454)
        Me.sbEnregistrer.Name = "sbEnregistrer"
        Me.sbEnregistrer.Size = New System.Drawing.Size(75, 23)
        Me.sbEnregistrer.TabIndex = 18
        Me.sbEnregistrer.Text = "Enregistrer"
        Me.sbEnregistrer.UseVisualStyleBackColor = True
        '
        'sbQuitter
        '
        Me.sbQuitter.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.sbQuitter.Location = New System.Drawing.Point(920, 454)
        Me.sbQuitter.Name = "sbQuitter"
        Me.sbQuitter.Size = New System.Drawing.Size(75, 23)
        Me.sbQuitter.TabIndex = 19
        Me.sbQuitter.Text = "Quitter"
        Me.sbQuitter.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TabControl2.Controls.Add(Me.tabPageSimple)
        Me.TabControl2.Controls.Add(Me.tabPagePerso)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Controls.Add(Me.tabPageListesComptes)
        Me.TabControl2.Controls.Add(Me.TabPageScanFolders)
        Me.TabControl2.Controls.Add(Me.TabPageDivers)
        Me.TabControl2.Location = New System.Drawing.Point(12, 12)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(979, 427)
        Me.TabControl2.TabIndex = 20
        '
        'tabPageSimple
        '
        Me.tabPageSimple.Controls.Add(Me.ModeSimple_chkModeSimple)
        Me.tabPageSimple.Controls.Add(Me.ModeSimple_panel)
        Me.tabPageSimple.Location = New System.Drawing.Point(4, 22)
        Me.tabPageSimple.Name = "tabPageSimple"
        Me.tabPageSimple.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageSimple.Size = New System.Drawing.Size(971, 401)
        Me.tabPageSimple.TabIndex = 0
        Me.tabPageSimple.Text = "Mode Simple"
        Me.tabPageSimple.UseVisualStyleBackColor = True
        '
        'ModeSimple_chkModeSimple
        '
        Me.ModeSimple_chkModeSimple.AutoSize = True
        Me.ModeSimple_chkModeSimple.Checked = True
        Me.ModeSimple_chkModeSimple.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ModeSimple_chkModeSimple.Location = New System.Drawing.Point(31, 19)
        Me.ModeSimple_chkModeSimple.Name = "ModeSimple_chkModeSimple"
        Me.ModeSimple_chkModeSimple.Size = New System.Drawing.Size(87, 17)
        Me.ModeSimple_chkModeSimple.TabIndex = 32
        Me.ModeSimple_chkModeSimple.Text = "Mode Simple"
        Me.ModeSimple_chkModeSimple.UseVisualStyleBackColor = True
        '
        'ModeSimple_panel
        '
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_chkDecouperLesFichiers)
        Me.ModeSimple_panel.Controls.Add(Me.ModeSimple_sbFichierScript)
        Me.ModeSimple_panel.Controls.Add(Me.Dupli_chkDupliquer)
        Me.ModeSimple_panel.Controls.Add(Me.ModeSimple_txtCheminCompletScript)
        Me.ModeSimple_panel.Controls.Add(Me.dataGridViewFolder)
        Me.ModeSimple_panel.Controls.Add(Me.ModeSimple_chkExecuterScript)
        Me.ModeSimple_panel.Controls.Add(Me.Label4)
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_ConserverFichierOrigine)
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_sbSupprimer)
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_txtExtension)
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_btnAddFolder)
        Me.ModeSimple_panel.Controls.Add(Me.Decoup_chkModifierExtensionFichiersDecoupes)
        Me.ModeSimple_panel.Location = New System.Drawing.Point(18, 42)
        Me.ModeSimple_panel.Name = "ModeSimple_panel"
        Me.ModeSimple_panel.Size = New System.Drawing.Size(843, 353)
        Me.ModeSimple_panel.TabIndex = 31
        '
        'Decoup_chkDecouperLesFichiers
        '
        Me.Decoup_chkDecouperLesFichiers.AutoSize = True
        Me.Decoup_chkDecouperLesFichiers.Location = New System.Drawing.Point(13, 12)
        Me.Decoup_chkDecouperLesFichiers.Name = "Decoup_chkDecouperLesFichiers"
        Me.Decoup_chkDecouperLesFichiers.Size = New System.Drawing.Size(124, 17)
        Me.Decoup_chkDecouperLesFichiers.TabIndex = 18
        Me.Decoup_chkDecouperLesFichiers.Text = "Découper les fichiers"
        Me.Decoup_chkDecouperLesFichiers.UseVisualStyleBackColor = True
        '
        'ModeSimple_sbFichierScript
        '
        Me.ModeSimple_sbFichierScript.Location = New System.Drawing.Point(588, 57)
        Me.ModeSimple_sbFichierScript.Name = "ModeSimple_sbFichierScript"
        Me.ModeSimple_sbFichierScript.Size = New System.Drawing.Size(28, 22)
        Me.ModeSimple_sbFichierScript.TabIndex = 30
        Me.ModeSimple_sbFichierScript.Text = "..."
        Me.ModeSimple_sbFichierScript.UseVisualStyleBackColor = True
        Me.ModeSimple_sbFichierScript.Visible = False
        '
        'Dupli_chkDupliquer
        '
        Me.Dupli_chkDupliquer.AutoSize = True
        Me.Dupli_chkDupliquer.Location = New System.Drawing.Point(13, 35)
        Me.Dupli_chkDupliquer.Name = "Dupli_chkDupliquer"
        Me.Dupli_chkDupliquer.Size = New System.Drawing.Size(220, 17)
        Me.Dupli_chkDupliquer.TabIndex = 19
        Me.Dupli_chkDupliquer.Text = "Dupliquer les fichiers (pas de découpage)"
        Me.Dupli_chkDupliquer.UseVisualStyleBackColor = True
        '
        'ModeSimple_txtCheminCompletScript
        '
        Me.ModeSimple_txtCheminCompletScript.Location = New System.Drawing.Point(152, 57)
        Me.ModeSimple_txtCheminCompletScript.Name = "ModeSimple_txtCheminCompletScript"
        Me.ModeSimple_txtCheminCompletScript.Size = New System.Drawing.Size(429, 20)
        Me.ModeSimple_txtCheminCompletScript.TabIndex = 29
        Me.ModeSimple_txtCheminCompletScript.Visible = False
        '
        'ModeSimple_chkExecuterScript
        '
        Me.ModeSimple_chkExecuterScript.AutoSize = True
        Me.ModeSimple_chkExecuterScript.Location = New System.Drawing.Point(13, 58)
        Me.ModeSimple_chkExecuterScript.Name = "ModeSimple_chkExecuterScript"
        Me.ModeSimple_chkExecuterScript.Size = New System.Drawing.Size(110, 17)
        Me.ModeSimple_chkExecuterScript.TabIndex = 28
        Me.ModeSimple_chkExecuterScript.Text = "Exécuter un script"
        Me.ModeSimple_chkExecuterScript.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(122, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Dossiers de destination :"
        '
        'Decoup_ConserverFichierOrigine
        '
        Me.Decoup_ConserverFichierOrigine.AutoSize = True
        Me.Decoup_ConserverFichierOrigine.Location = New System.Drawing.Point(13, 89)
        Me.Decoup_ConserverFichierOrigine.Name = "Decoup_ConserverFichierOrigine"
        Me.Decoup_ConserverFichierOrigine.Size = New System.Drawing.Size(158, 17)
        Me.Decoup_ConserverFichierOrigine.TabIndex = 21
        Me.Decoup_ConserverFichierOrigine.Text = "Conserver le fichier d'origine"
        Me.Decoup_ConserverFichierOrigine.UseVisualStyleBackColor = True
        '
        'Decoup_sbSupprimer
        '
        Me.Decoup_sbSupprimer.Location = New System.Drawing.Point(756, 145)
        Me.Decoup_sbSupprimer.Name = "Decoup_sbSupprimer"
        Me.Decoup_sbSupprimer.Size = New System.Drawing.Size(75, 23)
        Me.Decoup_sbSupprimer.TabIndex = 26
        Me.Decoup_sbSupprimer.Text = "Supprimer"
        Me.Decoup_sbSupprimer.UseVisualStyleBackColor = True
        '
        'Decoup_txtExtension
        '
        Me.Decoup_txtExtension.Enabled = False
        Me.Decoup_txtExtension.Location = New System.Drawing.Point(326, 111)
        Me.Decoup_txtExtension.Name = "Decoup_txtExtension"
        Me.Decoup_txtExtension.Size = New System.Drawing.Size(54, 20)
        Me.Decoup_txtExtension.TabIndex = 23
        Me.Decoup_txtExtension.Text = "TXT"
        '
        'Decoup_btnAddFolder
        '
        Me.Decoup_btnAddFolder.Location = New System.Drawing.Point(675, 145)
        Me.Decoup_btnAddFolder.Name = "Decoup_btnAddFolder"
        Me.Decoup_btnAddFolder.Size = New System.Drawing.Size(75, 23)
        Me.Decoup_btnAddFolder.TabIndex = 25
        Me.Decoup_btnAddFolder.Text = "Ajouter ..."
        Me.Decoup_btnAddFolder.UseVisualStyleBackColor = True
        '
        'Decoup_chkModifierExtensionFichiersDecoupes
        '
        Me.Decoup_chkModifierExtensionFichiersDecoupes.AutoSize = True
        Me.Decoup_chkModifierExtensionFichiersDecoupes.Location = New System.Drawing.Point(13, 112)
        Me.Decoup_chkModifierExtensionFichiersDecoupes.Name = "Decoup_chkModifierExtensionFichiersDecoupes"
        Me.Decoup_chkModifierExtensionFichiersDecoupes.Size = New System.Drawing.Size(298, 17)
        Me.Decoup_chkModifierExtensionFichiersDecoupes.TabIndex = 24
        Me.Decoup_chkModifierExtensionFichiersDecoupes.Text = "Modifier l'extension des fichiers découpés / dupliqués en :"
        Me.Decoup_chkModifierExtensionFichiersDecoupes.UseVisualStyleBackColor = True
        '
        'tabPagePerso
        '
        Me.tabPagePerso.Controls.Add(Me.sbPrioriteDown)
        Me.tabPagePerso.Controls.Add(Me.sbPrioriteUp)
        Me.tabPagePerso.Controls.Add(Me.Perso_sbAdd)
        Me.tabPagePerso.Controls.Add(Me.Perso_sbSupprimer)
        Me.tabPagePerso.Controls.Add(Me.Perso_sbModifier)
        Me.tabPagePerso.Controls.Add(Me.Perso_dgv)
        Me.tabPagePerso.Controls.Add(Me.Label1)
        Me.tabPagePerso.Location = New System.Drawing.Point(4, 22)
        Me.tabPagePerso.Name = "tabPagePerso"
        Me.tabPagePerso.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPagePerso.Size = New System.Drawing.Size(971, 401)
        Me.tabPagePerso.TabIndex = 1
        Me.tabPagePerso.Text = "Mode Personnalise"
        Me.tabPagePerso.UseVisualStyleBackColor = True
        '
        'sbPrioriteDown
        '
        Me.sbPrioriteDown.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbPrioriteDown.BackgroundImage = My.Resources.arrow_down
        Me.sbPrioriteDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.sbPrioriteDown.Location = New System.Drawing.Point(926, 87)
        Me.sbPrioriteDown.Name = "sbPrioriteDown"
        Me.sbPrioriteDown.Size = New System.Drawing.Size(39, 39)
        Me.sbPrioriteDown.TabIndex = 6
        Me.sbPrioriteDown.UseVisualStyleBackColor = True
        '
        'sbPrioriteUp
        '
        Me.sbPrioriteUp.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbPrioriteUp.BackgroundImage = My.Resources.arrow_up
        Me.sbPrioriteUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.sbPrioriteUp.Location = New System.Drawing.Point(926, 42)
        Me.sbPrioriteUp.Name = "sbPrioriteUp"
        Me.sbPrioriteUp.Size = New System.Drawing.Size(39, 39)
        Me.sbPrioriteUp.TabIndex = 5
        Me.sbPrioriteUp.UseVisualStyleBackColor = True
        '
        'Perso_sbAdd
        '
        Me.Perso_sbAdd.Location = New System.Drawing.Point(86, 13)
        Me.Perso_sbAdd.Name = "Perso_sbAdd"
        Me.Perso_sbAdd.Size = New System.Drawing.Size(75, 23)
        Me.Perso_sbAdd.TabIndex = 4
        Me.Perso_sbAdd.Text = "Ajouter ..."
        Me.Perso_sbAdd.UseVisualStyleBackColor = True
        '
        'Perso_sbSupprimer
        '
        Me.Perso_sbSupprimer.Location = New System.Drawing.Point(248, 13)
        Me.Perso_sbSupprimer.Name = "Perso_sbSupprimer"
        Me.Perso_sbSupprimer.Size = New System.Drawing.Size(75, 23)
        Me.Perso_sbSupprimer.TabIndex = 3
        Me.Perso_sbSupprimer.Text = "Supprimer"
        Me.Perso_sbSupprimer.UseVisualStyleBackColor = True
        '
        'Perso_sbModifier
        '
        Me.Perso_sbModifier.Location = New System.Drawing.Point(167, 13)
        Me.Perso_sbModifier.Name = "Perso_sbModifier"
        Me.Perso_sbModifier.Size = New System.Drawing.Size(75, 23)
        Me.Perso_sbModifier.TabIndex = 2
        Me.Perso_sbModifier.Text = "Modifier"
        Me.Perso_sbModifier.UseVisualStyleBackColor = True
        '
        'Perso_dgv
        '
        Me.Perso_dgv.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Perso_dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Perso_dgv.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.Perso_dgv.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Perso_dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.Perso_dgv.ColumnHeadersHeight = 29
        Me.Perso_dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPriorite, Me.colAction})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Perso_dgv.DefaultCellStyle = DataGridViewCellStyle5
        Me.Perso_dgv.Location = New System.Drawing.Point(22, 42)
        Me.Perso_dgv.Name = "Perso_dgv"
        Me.Perso_dgv.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Perso_dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.Perso_dgv.RowHeadersWidth = 51
        Me.Perso_dgv.Size = New System.Drawing.Size(898, 353)
        Me.Perso_dgv.TabIndex = 1
        '
        'colPriorite
        '
        Me.colPriorite.HeaderText = "Priorite"
        Me.colPriorite.MinimumWidth = 6
        Me.colPriorite.Name = "colPriorite"
        Me.colPriorite.ReadOnly = True
        '
        'colAction
        '
        Me.colAction.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colAction.HeaderText = "Action"
        Me.colAction.MinimumWidth = 6
        Me.colAction.Name = "colAction"
        Me.colAction.ReadOnly = True
        Me.colAction.Width = 62
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Actions :"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.sbRefreshLogs)
        Me.TabPage6.Controls.Add(Me.sbParcourirFichierTest)
        Me.TabPage6.Controls.Add(Me.rtbLogs)
        Me.TabPage6.Controls.Add(Me.sbPurger)
        Me.TabPage6.Controls.Add(Me.sbTester)
        Me.TabPage6.Controls.Add(Me.txtNomFichierTest)
        Me.TabPage6.Controls.Add(Me.Label3)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(971, 401)
        Me.TabPage6.TabIndex = 2
        Me.TabPage6.Text = "Logs et Tests"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'sbRefreshLogs
        '
        Me.sbRefreshLogs.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbRefreshLogs.Location = New System.Drawing.Point(706, 21)
        Me.sbRefreshLogs.Name = "sbRefreshLogs"
        Me.sbRefreshLogs.Size = New System.Drawing.Size(93, 23)
        Me.sbRefreshLogs.TabIndex = 8
        Me.sbRefreshLogs.Text = "Rafraichir"
        Me.sbRefreshLogs.UseVisualStyleBackColor = True
        '
        'sbParcourirFichierTest
        '
        Me.sbParcourirFichierTest.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbParcourirFichierTest.Location = New System.Drawing.Point(466, 21)
        Me.sbParcourirFichierTest.Name = "sbParcourirFichierTest"
        Me.sbParcourirFichierTest.Size = New System.Drawing.Size(29, 23)
        Me.sbParcourirFichierTest.TabIndex = 7
        Me.sbParcourirFichierTest.Text = "..."
        Me.sbParcourirFichierTest.UseVisualStyleBackColor = True
        '
        'rtbLogs
        '
        Me.rtbLogs.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.rtbLogs.Location = New System.Drawing.Point(21, 59)
        Me.rtbLogs.Name = "rtbLogs"
        Me.rtbLogs.Size = New System.Drawing.Size(828, 336)
        Me.rtbLogs.TabIndex = 6
        Me.rtbLogs.Text = ""
        '
        'sbPurger
        '
        Me.sbPurger.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbPurger.Location = New System.Drawing.Point(607, 21)
        Me.sbPurger.Name = "sbPurger"
        Me.sbPurger.Size = New System.Drawing.Size(93, 23)
        Me.sbPurger.TabIndex = 5
        Me.sbPurger.Text = "Purger"
        Me.sbPurger.UseVisualStyleBackColor = True
        '
        'sbTester
        '
        Me.sbTester.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.sbTester.Location = New System.Drawing.Point(508, 21)
        Me.sbTester.Name = "sbTester"
        Me.sbTester.Size = New System.Drawing.Size(93, 23)
        Me.sbTester.TabIndex = 4
        Me.sbTester.Text = "Tester"
        Me.sbTester.UseVisualStyleBackColor = True
        '
        'txtNomFichierTest
        '
        Me.txtNomFichierTest.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtNomFichierTest.Location = New System.Drawing.Point(147, 23)
        Me.txtNomFichierTest.Name = "txtNomFichierTest"
        Me.txtNomFichierTest.Size = New System.Drawing.Size(313, 20)
        Me.txtNomFichierTest.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tester avec le fichier :"
        '
        'tabPageListesComptes
        '
        Me.tabPageListesComptes.Controls.Add(Me.ListeCompte_sbAjouter)
        Me.tabPageListesComptes.Controls.Add(Me.ListeCompte_sbSupprimer)
        Me.tabPageListesComptes.Controls.Add(Me.ListeCompte_sbModifier)
        Me.tabPageListesComptes.Controls.Add(Me.ListeCompte_dgv)
        Me.tabPageListesComptes.Location = New System.Drawing.Point(4, 22)
        Me.tabPageListesComptes.Name = "tabPageListesComptes"
        Me.tabPageListesComptes.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageListesComptes.Size = New System.Drawing.Size(971, 401)
        Me.tabPageListesComptes.TabIndex = 3
        Me.tabPageListesComptes.Text = "Listes de comptes"
        Me.tabPageListesComptes.UseVisualStyleBackColor = True
        '
        'ListeCompte_sbAjouter
        '
        Me.ListeCompte_sbAjouter.Location = New System.Drawing.Point(16, 24)
        Me.ListeCompte_sbAjouter.Name = "ListeCompte_sbAjouter"
        Me.ListeCompte_sbAjouter.Size = New System.Drawing.Size(75, 23)
        Me.ListeCompte_sbAjouter.TabIndex = 7
        Me.ListeCompte_sbAjouter.Text = "Ajouter ..."
        Me.ListeCompte_sbAjouter.UseVisualStyleBackColor = True
        '
        'ListeCompte_sbSupprimer
        '
        Me.ListeCompte_sbSupprimer.Location = New System.Drawing.Point(178, 24)
        Me.ListeCompte_sbSupprimer.Name = "ListeCompte_sbSupprimer"
        Me.ListeCompte_sbSupprimer.Size = New System.Drawing.Size(75, 23)
        Me.ListeCompte_sbSupprimer.TabIndex = 6
        Me.ListeCompte_sbSupprimer.Text = "Supprimer"
        Me.ListeCompte_sbSupprimer.UseVisualStyleBackColor = True
        '
        'ListeCompte_sbModifier
        '
        Me.ListeCompte_sbModifier.Location = New System.Drawing.Point(97, 24)
        Me.ListeCompte_sbModifier.Name = "ListeCompte_sbModifier"
        Me.ListeCompte_sbModifier.Size = New System.Drawing.Size(75, 23)
        Me.ListeCompte_sbModifier.TabIndex = 5
        Me.ListeCompte_sbModifier.Text = "Modifier"
        Me.ListeCompte_sbModifier.UseVisualStyleBackColor = True
        '
        'ListeCompte_dgv
        '
        Me.ListeCompte_dgv.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ListeCompte_dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ListeCompte_dgv.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListeCompte_dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.ListeCompte_dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ListeCompte_dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNom, Me.colComptes})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ListeCompte_dgv.DefaultCellStyle = DataGridViewCellStyle8
        Me.ListeCompte_dgv.Location = New System.Drawing.Point(16, 68)
        Me.ListeCompte_dgv.Name = "ListeCompte_dgv"
        Me.ListeCompte_dgv.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListeCompte_dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.ListeCompte_dgv.RowHeadersWidth = 51
        Me.ListeCompte_dgv.Size = New System.Drawing.Size(845, 327)
        Me.ListeCompte_dgv.TabIndex = 0
        '
        'colNom
        '
        Me.colNom.DataPropertyName = "Nom"
        Me.colNom.FillWeight = 50.5228!
        Me.colNom.HeaderText = "Nom"
        Me.colNom.MinimumWidth = 6
        Me.colNom.Name = "colNom"
        Me.colNom.ReadOnly = True
        '
        'colComptes
        '
        Me.colComptes.DataPropertyName = "Liste"
        Me.colComptes.FillWeight = 200.4772!
        Me.colComptes.HeaderText = "Comptes"
        Me.colComptes.MinimumWidth = 6
        Me.colComptes.Name = "colComptes"
        Me.colComptes.ReadOnly = True
        Me.colComptes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TabPageScanFolders
        '
        Me.TabPageScanFolders.Controls.Add(Me.ScanFolder_txtExtensionToScan)
        Me.TabPageScanFolders.Controls.Add(Me.Label7)
        Me.TabPageScanFolders.Controls.Add(Me.ScanFolder_txtSuffixeFichiersDecoupes)
        Me.TabPageScanFolders.Controls.Add(Me.Label6)
        Me.TabPageScanFolders.Controls.Add(Me.ScanFolder_sbRemove)
        Me.TabPageScanFolders.Controls.Add(Me.ScanFolder_lbListeDossiers)
        Me.TabPageScanFolders.Controls.Add(Me.ScanFolder_sbAdd)
        Me.TabPageScanFolders.Controls.Add(Me.Label5)
        Me.TabPageScanFolders.Location = New System.Drawing.Point(4, 22)
        Me.TabPageScanFolders.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageScanFolders.Name = "TabPageScanFolders"
        Me.TabPageScanFolders.Size = New System.Drawing.Size(971, 401)
        Me.TabPageScanFolders.TabIndex = 5
        Me.TabPageScanFolders.Text = "Scan des dossiers"
        Me.TabPageScanFolders.UseVisualStyleBackColor = True
        '
        'ScanFolder_txtExtensionToScan
        '
        Me.ScanFolder_txtExtensionToScan.Location = New System.Drawing.Point(213, 284)
        Me.ScanFolder_txtExtensionToScan.Name = "ScanFolder_txtExtensionToScan"
        Me.ScanFolder_txtExtensionToScan.Size = New System.Drawing.Size(100, 20)
        Me.ScanFolder_txtExtensionToScan.TabIndex = 27
        Me.ScanFolder_txtExtensionToScan.Text = "*.*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 287)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(151, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Masque des fichiers à scanner"
        '
        'ScanFolder_txtSuffixeFichiersDecoupes
        '
        Me.ScanFolder_txtSuffixeFichiersDecoupes.Location = New System.Drawing.Point(213, 310)
        Me.ScanFolder_txtSuffixeFichiersDecoupes.Name = "ScanFolder_txtSuffixeFichiersDecoupes"
        Me.ScanFolder_txtSuffixeFichiersDecoupes.Size = New System.Drawing.Size(100, 20)
        Me.ScanFolder_txtSuffixeFichiersDecoupes.TabIndex = 25
        Me.ScanFolder_txtSuffixeFichiersDecoupes.Text = "_cut"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 313)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(189, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Suffixe des noms de fichier découpés :"
        '
        'ScanFolder_sbRemove
        '
        Me.ScanFolder_sbRemove.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ScanFolder_sbRemove.Location = New System.Drawing.Point(764, 19)
        Me.ScanFolder_sbRemove.Name = "ScanFolder_sbRemove"
        Me.ScanFolder_sbRemove.Size = New System.Drawing.Size(75, 23)
        Me.ScanFolder_sbRemove.TabIndex = 23
        Me.ScanFolder_sbRemove.Text = "Supprimer"
        Me.ScanFolder_sbRemove.UseVisualStyleBackColor = True
        '
        'ScanFolder_lbListeDossiers
        '
        Me.ScanFolder_lbListeDossiers.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ScanFolder_lbListeDossiers.FormattingEnabled = True
        Me.ScanFolder_lbListeDossiers.Location = New System.Drawing.Point(18, 54)
        Me.ScanFolder_lbListeDossiers.Name = "ScanFolder_lbListeDossiers"
        Me.ScanFolder_lbListeDossiers.Size = New System.Drawing.Size(821, 212)
        Me.ScanFolder_lbListeDossiers.TabIndex = 20
        '
        'ScanFolder_sbAdd
        '
        Me.ScanFolder_sbAdd.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ScanFolder_sbAdd.Location = New System.Drawing.Point(678, 19)
        Me.ScanFolder_sbAdd.Name = "ScanFolder_sbAdd"
        Me.ScanFolder_sbAdd.Size = New System.Drawing.Size(75, 23)
        Me.ScanFolder_sbAdd.TabIndex = 22
        Me.ScanFolder_sbAdd.Text = "Ajouter ..."
        Me.ScanFolder_sbAdd.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(122, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Dossiers de destination :"
        '
        'TabPageDivers
        '
        Me.TabPageDivers.Controls.Add(Me.Label2)
        Me.TabPageDivers.Controls.Add(Me.divers_txtNouvelleExtension)
        Me.TabPageDivers.Controls.Add(Me.divers_cbModifierExtension)
        Me.TabPageDivers.Controls.Add(Me.divers_sbChangeDossier)
        Me.TabPageDivers.Controls.Add(Me.divers_txtNouveauDossier)
        Me.TabPageDivers.Controls.Add(Me.divers_cbDeplacerDossier)
        Me.TabPageDivers.Controls.Add(Me.divers_rbNePasHorodaterNiSupprimer)
        Me.TabPageDivers.Controls.Add(Me.divers_rbHorodaterFichier)
        Me.TabPageDivers.Controls.Add(Me.divers_rbSupprimerFichier)
        Me.TabPageDivers.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDivers.Name = "TabPageDivers"
        Me.TabPageDivers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageDivers.Size = New System.Drawing.Size(971, 401)
        Me.TabPageDivers.TabIndex = 6
        Me.TabPageDivers.Text = "Divers"
        Me.TabPageDivers.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(502, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Si le mode personnalisé est actif, et que le fichier ne correspond pas aux critères des actions paramétrées"
        '
        'divers_txtNouvelleExtension
        '
        Me.divers_txtNouvelleExtension.Location = New System.Drawing.Point(191, 122)
        Me.divers_txtNouvelleExtension.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_txtNouvelleExtension.Name = "divers_txtNouvelleExtension"
        Me.divers_txtNouvelleExtension.Size = New System.Drawing.Size(156, 20)
        Me.divers_txtNouvelleExtension.TabIndex = 42
        Me.divers_txtNouvelleExtension.Visible = False
        '
        'divers_cbModifierExtension
        '
        Me.divers_cbModifierExtension.AutoSize = True
        Me.divers_cbModifierExtension.Location = New System.Drawing.Point(26, 124)
        Me.divers_cbModifierExtension.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_cbModifierExtension.Name = "divers_cbModifierExtension"
        Me.divers_cbModifierExtension.Size = New System.Drawing.Size(121, 17)
        Me.divers_cbModifierExtension.TabIndex = 41
        Me.divers_cbModifierExtension.Text = "Modifier l'extension :"
        Me.divers_cbModifierExtension.UseVisualStyleBackColor = True
        '
        'divers_sbChangeDossier
        '
        Me.divers_sbChangeDossier.Location = New System.Drawing.Point(590, 146)
        Me.divers_sbChangeDossier.Name = "divers_sbChangeDossier"
        Me.divers_sbChangeDossier.Size = New System.Drawing.Size(29, 22)
        Me.divers_sbChangeDossier.TabIndex = 40
        Me.divers_sbChangeDossier.Text = "..."
        Me.divers_sbChangeDossier.UseVisualStyleBackColor = True
        Me.divers_sbChangeDossier.Visible = False
        '
        'divers_txtNouveauDossier
        '
        Me.divers_txtNouveauDossier.Location = New System.Drawing.Point(191, 146)
        Me.divers_txtNouveauDossier.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_txtNouveauDossier.Name = "divers_txtNouveauDossier"
        Me.divers_txtNouveauDossier.Size = New System.Drawing.Size(394, 20)
        Me.divers_txtNouveauDossier.TabIndex = 39
        Me.divers_txtNouveauDossier.Visible = False
        '
        'divers_cbDeplacerDossier
        '
        Me.divers_cbDeplacerDossier.AutoSize = True
        Me.divers_cbDeplacerDossier.Location = New System.Drawing.Point(26, 148)
        Me.divers_cbDeplacerDossier.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_cbDeplacerDossier.Name = "divers_cbDeplacerDossier"
        Me.divers_cbDeplacerDossier.Size = New System.Drawing.Size(152, 17)
        Me.divers_cbDeplacerDossier.TabIndex = 38
        Me.divers_cbDeplacerDossier.Text = "Déplacer dans ce dossier :"
        Me.divers_cbDeplacerDossier.UseVisualStyleBackColor = True
        '
        'divers_rbNePasHorodaterNiSupprimer
        '
        Me.divers_rbNePasHorodaterNiSupprimer.AutoSize = True
        Me.divers_rbNePasHorodaterNiSupprimer.Checked = True
        Me.divers_rbNePasHorodaterNiSupprimer.Location = New System.Drawing.Point(26, 57)
        Me.divers_rbNePasHorodaterNiSupprimer.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_rbNePasHorodaterNiSupprimer.Name = "divers_rbNePasHorodaterNiSupprimer"
        Me.divers_rbNePasHorodaterNiSupprimer.Size = New System.Drawing.Size(208, 17)
        Me.divers_rbNePasHorodaterNiSupprimer.TabIndex = 37
        Me.divers_rbNePasHorodaterNiSupprimer.TabStop = True
        Me.divers_rbNePasHorodaterNiSupprimer.Text = "Ne pas horodater ni supprimer le fichier"
        Me.divers_rbNePasHorodaterNiSupprimer.UseVisualStyleBackColor = True
        '
        'divers_rbHorodaterFichier
        '
        Me.divers_rbHorodaterFichier.AutoSize = True
        Me.divers_rbHorodaterFichier.Location = New System.Drawing.Point(26, 99)
        Me.divers_rbHorodaterFichier.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_rbHorodaterFichier.Name = "divers_rbHorodaterFichier"
        Me.divers_rbHorodaterFichier.Size = New System.Drawing.Size(114, 17)
        Me.divers_rbHorodaterFichier.TabIndex = 36
        Me.divers_rbHorodaterFichier.Text = "Horodater le fichier"
        Me.divers_rbHorodaterFichier.UseVisualStyleBackColor = True
        '
        'divers_rbSupprimerFichier
        '
        Me.divers_rbSupprimerFichier.AutoSize = True
        Me.divers_rbSupprimerFichier.Location = New System.Drawing.Point(26, 78)
        Me.divers_rbSupprimerFichier.Margin = New System.Windows.Forms.Padding(2)
        Me.divers_rbSupprimerFichier.Name = "divers_rbSupprimerFichier"
        Me.divers_rbSupprimerFichier.Size = New System.Drawing.Size(114, 17)
        Me.divers_rbSupprimerFichier.TabIndex = 34
        Me.divers_rbSupprimerFichier.Text = "Supprimer le fichier"
        Me.divers_rbSupprimerFichier.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblResult
        '
        Me.lblResult.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.lblResult.AutoSize = True
        Me.lblResult.Location = New System.Drawing.Point(653, 459)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(152, 13)
        Me.lblResult.TabIndex = 21
        Me.lblResult.Text = "Modifications prises en compte"
        Me.lblResult.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Button1.Location = New System.Drawing.Point(16, 454)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Aide"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 489)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.sbQuitter)
        Me.Controls.Add(Me.sbEnregistrer)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Paramétrage du script Post Télétransmission"
        CType(Me.dataGridViewFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.tabPageSimple.ResumeLayout(False)
        Me.tabPageSimple.PerformLayout()
        Me.ModeSimple_panel.ResumeLayout(False)
        Me.ModeSimple_panel.PerformLayout()
        Me.tabPagePerso.ResumeLayout(False)
        Me.tabPagePerso.PerformLayout()
        CType(Me.Perso_dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.tabPageListesComptes.ResumeLayout(False)
        CType(Me.ListeCompte_dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageScanFolders.ResumeLayout(False)
        Me.TabPageScanFolders.PerformLayout()
        Me.TabPageDivers.ResumeLayout(False)
        Me.TabPageDivers.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents sbEnregistrer As Button
    Friend WithEvents sbQuitter As Button
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents tabPageSimple As TabPage
    Friend WithEvents tabPagePerso As TabPage
    Friend WithEvents Perso_sbAdd As Button
    Friend WithEvents Perso_sbSupprimer As Button
    Friend WithEvents Perso_sbModifier As Button
    Friend WithEvents Perso_dgv As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents colPriorite As DataGridViewTextBoxColumn
    Friend WithEvents colAction As DataGridViewTextBoxColumn
    Friend WithEvents sbPrioriteDown As Button
    Friend WithEvents sbPrioriteUp As Button
    Friend WithEvents tabPageListesComptes As TabPage
    Friend WithEvents ListeCompte_dgv As DataGridView
    Friend WithEvents ListeCompte_sbAjouter As Button
    Friend WithEvents ListeCompte_sbSupprimer As Button
    Friend WithEvents ListeCompte_sbModifier As Button
    Friend WithEvents sbPurger As Button
    Friend WithEvents sbTester As Button
    Friend WithEvents txtNomFichierTest As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents rtbLogs As RichTextBox
    Friend WithEvents sbParcourirFichierTest As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents sbRefreshLogs As Button
    Friend WithEvents lblResult As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Button1 As Button
    Friend WithEvents TabPageScanFolders As TabPage
    Friend WithEvents ScanFolder_sbRemove As Button
    Friend WithEvents ScanFolder_lbListeDossiers As ListBox
    Friend WithEvents ScanFolder_sbAdd As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents ScanFolder_txtSuffixeFichiersDecoupes As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents ScanFolder_txtExtensionToScan As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Dupli_chkDupliquer As RadioButton
    Friend WithEvents Decoup_chkDecouperLesFichiers As RadioButton
    Private WithEvents dataGridViewFolder As DataGridView
    Friend WithEvents Decoup_sbSupprimer As Button
    Friend WithEvents Decoup_btnAddFolder As Button
    Friend WithEvents Decoup_chkModifierExtensionFichiersDecoupes As CheckBox
    Friend WithEvents Decoup_txtExtension As TextBox
    Friend WithEvents Decoup_ConserverFichierOrigine As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ModeSimple_sbFichierScript As Button
    Friend WithEvents ModeSimple_txtCheminCompletScript As TextBox
    Friend WithEvents ModeSimple_chkExecuterScript As RadioButton
    Friend WithEvents ModeSimple_panel As Panel
    Friend WithEvents ModeSimple_chkModeSimple As CheckBox
    Friend WithEvents colNom As DataGridViewTextBoxColumn
    Friend WithEvents colComptes As DataGridViewTextBoxColumn
    Friend WithEvents TabPageDivers As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents divers_txtNouvelleExtension As TextBox
    Friend WithEvents divers_cbModifierExtension As CheckBox
    Friend WithEvents divers_sbChangeDossier As Button
    Friend WithEvents divers_txtNouveauDossier As TextBox
    Friend WithEvents divers_cbDeplacerDossier As CheckBox
    Friend WithEvents divers_rbNePasHorodaterNiSupprimer As RadioButton
    Friend WithEvents divers_rbHorodaterFichier As RadioButton
    Friend WithEvents divers_rbSupprimerFichier As RadioButton
End Class
