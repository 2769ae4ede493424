<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAjoutPerso
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAjoutPerso))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboCondition = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sbQuitter = New System.Windows.Forms.Button()
        Me.sbEnregistrer = New System.Windows.Forms.Button()
        Me.txtCondition = New System.Windows.Forms.TextBox()
        Me.chkRenommerFichierSansExtension = New System.Windows.Forms.CheckBox()
        Me.txtRenommageSansExtension = New System.Windows.Forms.TextBox()
        Me.chkRenommerExtension = New System.Windows.Forms.CheckBox()
        Me.txtRenommageExtension = New System.Windows.Forms.TextBox()
        Me.rbDeplacer = New System.Windows.Forms.RadioButton()
        Me.rbDupliquer = New System.Windows.Forms.RadioButton()
        Me.sbAjouter = New System.Windows.Forms.Button()
        Me.sbSupprimer = New System.Windows.Forms.Button()
        Me.rbPasDeDeplacementCopie = New System.Windows.Forms.RadioButton()
        Me.chkDecouper = New System.Windows.Forms.CheckBox()
        Me.rtbDossiers = New System.Windows.Forms.ListBox()
        Me.chkConserverFichierOrigine = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageActionsGlobalesFichier = New System.Windows.Forms.TabPage()
        Me.TabPageActionsParcoursFichier = New System.Windows.Forms.TabPage()
        Me.Parcours_chkConserverFichierOrigine = New System.Windows.Forms.CheckBox()
        Me.Parcours_sbSupprimer = New System.Windows.Forms.Button()
        Me.Parcours_sbModifier = New System.Windows.Forms.Button()
        Me.Parcours_sbAjouter = New System.Windows.Forms.Button()
        Me.Parcours_dgv = New System.Windows.Forms.DataGridView()
        Me.RawData = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListeDesComptes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DossierDestination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CheminDestination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExtensionDestination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeAction = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Parcours_chkExtension = New System.Windows.Forms.CheckBox()
        Me.Parcours_txtExtension = New System.Windows.Forms.TextBox()
        Me.Parcours_chkNomContient = New System.Windows.Forms.CheckBox()
        Me.Parcours_txtNomContient = New System.Windows.Forms.TextBox()
        Me.Parcours_chkNomTermine = New System.Windows.Forms.CheckBox()
        Me.Parcours_txtNomTermine = New System.Windows.Forms.TextBox()
        Me.Parcours_chkNomCommence = New System.Windows.Forms.CheckBox()
        Me.Parcours_txtNomCommence = New System.Windows.Forms.TextBox()
        Me.Global_rbActionGlobalesSurFichier = New System.Windows.Forms.RadioButton()
        Me.Global_rbActionParcoursFichier = New System.Windows.Forms.RadioButton()
        Me.pnlTypeDecoupage = New System.Windows.Forms.Panel()
        Me.rbDecoupageFichierExtrait = New System.Windows.Forms.RadioButton()
        Me.rbDecoupageFichierCODA = New System.Windows.Forms.RadioButton()
        Me.TabControl1.SuspendLayout()
        Me.TabPageActionsGlobalesFichier.SuspendLayout()
        Me.TabPageActionsParcoursFichier.SuspendLayout()
        CType(Me.Parcours_dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTypeDecoupage.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Si :"
        '
        'cboCondition
        '
        Me.cboCondition.FormattingEnabled = True
        Me.cboCondition.Items.AddRange(New Object() {"L'extension est", "Le fichier contient", "Le fichier commence par", "Le fichier termine par"})
        Me.cboCondition.Location = New System.Drawing.Point(71, 26)
        Me.cboCondition.Name = "cboCondition"
        Me.cboCondition.Size = New System.Drawing.Size(249, 21)
        Me.cboCondition.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Alors : "
        '
        'sbQuitter
        '
        Me.sbQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbQuitter.Location = New System.Drawing.Point(867, 538)
        Me.sbQuitter.Name = "sbQuitter"
        Me.sbQuitter.Size = New System.Drawing.Size(75, 23)
        Me.sbQuitter.TabIndex = 16
        Me.sbQuitter.Text = "Quitter"
        Me.sbQuitter.UseVisualStyleBackColor = True
        '
        'sbEnregistrer
        '
        Me.sbEnregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbEnregistrer.Location = New System.Drawing.Point(786, 538)
        Me.sbEnregistrer.Name = "sbEnregistrer"
        Me.sbEnregistrer.Size = New System.Drawing.Size(75, 23)
        Me.sbEnregistrer.TabIndex = 15
        Me.sbEnregistrer.Text = "Enregistrer"
        Me.sbEnregistrer.UseVisualStyleBackColor = True
        '
        'txtCondition
        '
        Me.txtCondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCondition.Location = New System.Drawing.Point(341, 26)
        Me.txtCondition.Name = "txtCondition"
        Me.txtCondition.Size = New System.Drawing.Size(561, 20)
        Me.txtCondition.TabIndex = 2
        '
        'chkRenommerFichierSansExtension
        '
        Me.chkRenommerFichierSansExtension.AutoSize = True
        Me.chkRenommerFichierSansExtension.Location = New System.Drawing.Point(8, 161)
        Me.chkRenommerFichierSansExtension.Name = "chkRenommerFichierSansExtension"
        Me.chkRenommerFichierSansExtension.Size = New System.Drawing.Size(216, 17)
        Me.chkRenommerFichierSansExtension.TabIndex = 5
        Me.chkRenommerFichierSansExtension.Text = "Renommer le fichier (sans extension) en "
        Me.chkRenommerFichierSansExtension.UseVisualStyleBackColor = True
        '
        'txtRenommageSansExtension
        '
        Me.txtRenommageSansExtension.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRenommageSansExtension.Enabled = False
        Me.txtRenommageSansExtension.Location = New System.Drawing.Point(250, 155)
        Me.txtRenommageSansExtension.Name = "txtRenommageSansExtension"
        Me.txtRenommageSansExtension.Size = New System.Drawing.Size(370, 20)
        Me.txtRenommageSansExtension.TabIndex = 6
        '
        'chkRenommerExtension
        '
        Me.chkRenommerExtension.AutoSize = True
        Me.chkRenommerExtension.Location = New System.Drawing.Point(9, 187)
        Me.chkRenommerExtension.Name = "chkRenommerExtension"
        Me.chkRenommerExtension.Size = New System.Drawing.Size(144, 17)
        Me.chkRenommerExtension.TabIndex = 7
        Me.chkRenommerExtension.Text = "Renommer l'extension en"
        Me.chkRenommerExtension.UseVisualStyleBackColor = True
        '
        'txtRenommageExtension
        '
        Me.txtRenommageExtension.Enabled = False
        Me.txtRenommageExtension.Location = New System.Drawing.Point(250, 181)
        Me.txtRenommageExtension.Name = "txtRenommageExtension"
        Me.txtRenommageExtension.Size = New System.Drawing.Size(70, 20)
        Me.txtRenommageExtension.TabIndex = 8
        '
        'rbDeplacer
        '
        Me.rbDeplacer.AutoSize = True
        Me.rbDeplacer.Location = New System.Drawing.Point(177, 208)
        Me.rbDeplacer.Name = "rbDeplacer"
        Me.rbDeplacer.Size = New System.Drawing.Size(91, 17)
        Me.rbDeplacer.TabIndex = 10
        Me.rbDeplacer.Text = "Déplacer vers"
        Me.rbDeplacer.UseVisualStyleBackColor = True
        '
        'rbDupliquer
        '
        Me.rbDupliquer.AutoSize = True
        Me.rbDupliquer.Location = New System.Drawing.Point(274, 208)
        Me.rbDupliquer.Name = "rbDupliquer"
        Me.rbDupliquer.Size = New System.Drawing.Size(78, 17)
        Me.rbDupliquer.TabIndex = 11
        Me.rbDupliquer.Text = "Copier vers"
        Me.rbDupliquer.UseVisualStyleBackColor = True
        '
        'sbAjouter
        '
        Me.sbAjouter.Enabled = False
        Me.sbAjouter.Location = New System.Drawing.Point(9, 232)
        Me.sbAjouter.Name = "sbAjouter"
        Me.sbAjouter.Size = New System.Drawing.Size(75, 23)
        Me.sbAjouter.TabIndex = 12
        Me.sbAjouter.Text = "Ajouter"
        Me.sbAjouter.UseVisualStyleBackColor = True
        '
        'sbSupprimer
        '
        Me.sbSupprimer.Enabled = False
        Me.sbSupprimer.Location = New System.Drawing.Point(94, 232)
        Me.sbSupprimer.Name = "sbSupprimer"
        Me.sbSupprimer.Size = New System.Drawing.Size(75, 23)
        Me.sbSupprimer.TabIndex = 13
        Me.sbSupprimer.Text = "Supprimer"
        Me.sbSupprimer.UseVisualStyleBackColor = True
        '
        'rbPasDeDeplacementCopie
        '
        Me.rbPasDeDeplacementCopie.AutoSize = True
        Me.rbPasDeDeplacementCopie.Checked = True
        Me.rbPasDeDeplacementCopie.Location = New System.Drawing.Point(9, 208)
        Me.rbPasDeDeplacementCopie.Name = "rbPasDeDeplacementCopie"
        Me.rbPasDeDeplacementCopie.Size = New System.Drawing.Size(160, 17)
        Me.rbPasDeDeplacementCopie.TabIndex = 9
        Me.rbPasDeDeplacementCopie.TabStop = True
        Me.rbPasDeDeplacementCopie.Text = "Pas de déplacement / Copie"
        Me.rbPasDeDeplacementCopie.UseVisualStyleBackColor = True
        '
        'chkDecouper
        '
        Me.chkDecouper.AutoSize = True
        Me.chkDecouper.Location = New System.Drawing.Point(8, 125)
        Me.chkDecouper.Name = "chkDecouper"
        Me.chkDecouper.Size = New System.Drawing.Size(121, 17)
        Me.chkDecouper.TabIndex = 4
        Me.chkDecouper.Text = "Découper le fichier :"
        Me.chkDecouper.UseVisualStyleBackColor = True
        '
        'rtbDossiers
        '
        Me.rtbDossiers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbDossiers.FormattingEnabled = True
        Me.rtbDossiers.Location = New System.Drawing.Point(9, 276)
        Me.rtbDossiers.Name = "rtbDossiers"
        Me.rtbDossiers.Size = New System.Drawing.Size(893, 173)
        Me.rtbDossiers.TabIndex = 14
        '
        'chkConserverFichierOrigine
        '
        Me.chkConserverFichierOrigine.AutoSize = True
        Me.chkConserverFichierOrigine.Location = New System.Drawing.Point(8, 98)
        Me.chkConserverFichierOrigine.Name = "chkConserverFichierOrigine"
        Me.chkConserverFichierOrigine.Size = New System.Drawing.Size(158, 17)
        Me.chkConserverFichierOrigine.TabIndex = 3
        Me.chkConserverFichierOrigine.Text = "Conserver le fichier d'origine"
        Me.chkConserverFichierOrigine.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageActionsGlobalesFichier)
        Me.TabControl1.Controls.Add(Me.TabPageActionsParcoursFichier)
        Me.TabControl1.ItemSize = New System.Drawing.Size(148, 1)
        Me.TabControl1.Location = New System.Drawing.Point(12, 44)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(930, 478)
        Me.TabControl1.TabIndex = 18
        '
        'TabPageActionsGlobalesFichier
        '
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.pnlTypeDecoupage)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.chkConserverFichierOrigine)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.txtCondition)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.Label2)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.chkRenommerFichierSansExtension)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.rtbDossiers)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.cboCondition)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.Label1)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.txtRenommageSansExtension)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.chkDecouper)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.chkRenommerExtension)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.rbPasDeDeplacementCopie)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.txtRenommageExtension)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.sbSupprimer)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.rbDeplacer)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.sbAjouter)
        Me.TabPageActionsGlobalesFichier.Controls.Add(Me.rbDupliquer)
        Me.TabPageActionsGlobalesFichier.Location = New System.Drawing.Point(4, 5)
        Me.TabPageActionsGlobalesFichier.Name = "TabPageActionsGlobalesFichier"
        Me.TabPageActionsGlobalesFichier.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageActionsGlobalesFichier.Size = New System.Drawing.Size(922, 469)
        Me.TabPageActionsGlobalesFichier.TabIndex = 0
        Me.TabPageActionsGlobalesFichier.UseVisualStyleBackColor = True
        '
        'TabPageActionsParcoursFichier
        '
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_chkConserverFichierOrigine)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_sbSupprimer)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_sbModifier)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_sbAjouter)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_dgv)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_chkExtension)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_txtExtension)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_chkNomContient)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_txtNomContient)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_chkNomTermine)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_txtNomTermine)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_chkNomCommence)
        Me.TabPageActionsParcoursFichier.Controls.Add(Me.Parcours_txtNomCommence)
        Me.TabPageActionsParcoursFichier.Location = New System.Drawing.Point(4, 5)
        Me.TabPageActionsParcoursFichier.Name = "TabPageActionsParcoursFichier"
        Me.TabPageActionsParcoursFichier.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageActionsParcoursFichier.Size = New System.Drawing.Size(922, 469)
        Me.TabPageActionsParcoursFichier.TabIndex = 1
        Me.TabPageActionsParcoursFichier.UseVisualStyleBackColor = True
        '
        'Parcours_chkConserverFichierOrigine
        '
        Me.Parcours_chkConserverFichierOrigine.AutoSize = True
        Me.Parcours_chkConserverFichierOrigine.Location = New System.Drawing.Point(7, 443)
        Me.Parcours_chkConserverFichierOrigine.Name = "Parcours_chkConserverFichierOrigine"
        Me.Parcours_chkConserverFichierOrigine.Size = New System.Drawing.Size(158, 17)
        Me.Parcours_chkConserverFichierOrigine.TabIndex = 17
        Me.Parcours_chkConserverFichierOrigine.Text = "Conserver le fichier d'origine"
        Me.Parcours_chkConserverFichierOrigine.UseVisualStyleBackColor = True
        '
        'Parcours_sbSupprimer
        '
        Me.Parcours_sbSupprimer.Location = New System.Drawing.Point(184, 168)
        Me.Parcours_sbSupprimer.Name = "Parcours_sbSupprimer"
        Me.Parcours_sbSupprimer.Size = New System.Drawing.Size(75, 23)
        Me.Parcours_sbSupprimer.TabIndex = 16
        Me.Parcours_sbSupprimer.Text = "Supprimer"
        Me.Parcours_sbSupprimer.UseVisualStyleBackColor = True
        '
        'Parcours_sbModifier
        '
        Me.Parcours_sbModifier.Location = New System.Drawing.Point(93, 168)
        Me.Parcours_sbModifier.Name = "Parcours_sbModifier"
        Me.Parcours_sbModifier.Size = New System.Drawing.Size(75, 23)
        Me.Parcours_sbModifier.TabIndex = 15
        Me.Parcours_sbModifier.Text = "Modifier"
        Me.Parcours_sbModifier.UseVisualStyleBackColor = True
        '
        'Parcours_sbAjouter
        '
        Me.Parcours_sbAjouter.Location = New System.Drawing.Point(6, 168)
        Me.Parcours_sbAjouter.Name = "Parcours_sbAjouter"
        Me.Parcours_sbAjouter.Size = New System.Drawing.Size(75, 23)
        Me.Parcours_sbAjouter.TabIndex = 14
        Me.Parcours_sbAjouter.Text = "Ajouter"
        Me.Parcours_sbAjouter.UseVisualStyleBackColor = True
        '
        'Parcours_dgv
        '
        Me.Parcours_dgv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Parcours_dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Parcours_dgv.BackgroundColor = System.Drawing.Color.White
        Me.Parcours_dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Parcours_dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RawData, Me.ListeDesComptes, Me.DossierDestination, Me.CheminDestination, Me.ExtensionDestination, Me.TypeAction})
        Me.Parcours_dgv.Location = New System.Drawing.Point(6, 197)
        Me.Parcours_dgv.Name = "Parcours_dgv"
        Me.Parcours_dgv.ReadOnly = True
        Me.Parcours_dgv.Size = New System.Drawing.Size(892, 231)
        Me.Parcours_dgv.TabIndex = 13
        '
        'RawData
        '
        Me.RawData.DataPropertyName = "RawData"
        Me.RawData.HeaderText = "RawData"
        Me.RawData.Name = "RawData"
        Me.RawData.ReadOnly = True
        Me.RawData.Visible = False
        '
        'ListeDesComptes
        '
        Me.ListeDesComptes.DataPropertyName = "ListeDesComptes"
        Me.ListeDesComptes.HeaderText = "Liste des comptes"
        Me.ListeDesComptes.Name = "ListeDesComptes"
        Me.ListeDesComptes.ReadOnly = True
        '
        'DossierDestination
        '
        Me.DossierDestination.DataPropertyName = "DossierDestination"
        Me.DossierDestination.HeaderText = "Dossier de destination"
        Me.DossierDestination.Name = "DossierDestination"
        Me.DossierDestination.ReadOnly = True
        '
        'CheminDestination
        '
        Me.CheminDestination.DataPropertyName = "CheminDestination"
        Me.CheminDestination.HeaderText = "Nom du fichier de destination"
        Me.CheminDestination.Name = "CheminDestination"
        Me.CheminDestination.ReadOnly = True
        '
        'ExtensionDestination
        '
        Me.ExtensionDestination.DataPropertyName = "ExtensionDestination"
        Me.ExtensionDestination.HeaderText = "Extension de destination"
        Me.ExtensionDestination.Name = "ExtensionDestination"
        Me.ExtensionDestination.ReadOnly = True
        '
        'TypeAction
        '
        Me.TypeAction.DataPropertyName = "TypeAction"
        Me.TypeAction.HeaderText = "Type d'Action"
        Me.TypeAction.Name = "TypeAction"
        Me.TypeAction.ReadOnly = True
        '
        'Parcours_chkExtension
        '
        Me.Parcours_chkExtension.AutoSize = True
        Me.Parcours_chkExtension.Location = New System.Drawing.Point(6, 122)
        Me.Parcours_chkExtension.Name = "Parcours_chkExtension"
        Me.Parcours_chkExtension.Size = New System.Drawing.Size(156, 17)
        Me.Parcours_chkExtension.TabIndex = 12
        Me.Parcours_chkExtension.Text = "Si l'extension du fichier est :"
        Me.Parcours_chkExtension.UseVisualStyleBackColor = True
        '
        'Parcours_txtExtension
        '
        Me.Parcours_txtExtension.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Parcours_txtExtension.Location = New System.Drawing.Point(215, 120)
        Me.Parcours_txtExtension.Name = "Parcours_txtExtension"
        Me.Parcours_txtExtension.Size = New System.Drawing.Size(357, 20)
        Me.Parcours_txtExtension.TabIndex = 11
        '
        'Parcours_chkNomContient
        '
        Me.Parcours_chkNomContient.AutoSize = True
        Me.Parcours_chkNomContient.Location = New System.Drawing.Point(6, 86)
        Me.Parcours_chkNomContient.Name = "Parcours_chkNomContient"
        Me.Parcours_chkNomContient.Size = New System.Drawing.Size(162, 17)
        Me.Parcours_chkNomContient.TabIndex = 10
        Me.Parcours_chkNomContient.Text = "Si le nom du fichier contient :"
        Me.Parcours_chkNomContient.UseVisualStyleBackColor = True
        '
        'Parcours_txtNomContient
        '
        Me.Parcours_txtNomContient.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Parcours_txtNomContient.Location = New System.Drawing.Point(215, 84)
        Me.Parcours_txtNomContient.Name = "Parcours_txtNomContient"
        Me.Parcours_txtNomContient.Size = New System.Drawing.Size(504, 20)
        Me.Parcours_txtNomContient.TabIndex = 9
        '
        'Parcours_chkNomTermine
        '
        Me.Parcours_chkNomTermine.AutoSize = True
        Me.Parcours_chkNomTermine.Location = New System.Drawing.Point(6, 53)
        Me.Parcours_chkNomTermine.Name = "Parcours_chkNomTermine"
        Me.Parcours_chkNomTermine.Size = New System.Drawing.Size(190, 17)
        Me.Parcours_chkNomTermine.TabIndex = 8
        Me.Parcours_chkNomTermine.Text = "Si le nom du fichier se termine par :"
        Me.Parcours_chkNomTermine.UseVisualStyleBackColor = True
        '
        'Parcours_txtNomTermine
        '
        Me.Parcours_txtNomTermine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Parcours_txtNomTermine.Location = New System.Drawing.Point(215, 51)
        Me.Parcours_txtNomTermine.Name = "Parcours_txtNomTermine"
        Me.Parcours_txtNomTermine.Size = New System.Drawing.Size(504, 20)
        Me.Parcours_txtNomTermine.TabIndex = 7
        '
        'Parcours_chkNomCommence
        '
        Me.Parcours_chkNomCommence.AutoSize = True
        Me.Parcours_chkNomCommence.Location = New System.Drawing.Point(6, 21)
        Me.Parcours_chkNomCommence.Name = "Parcours_chkNomCommence"
        Me.Parcours_chkNomCommence.Size = New System.Drawing.Size(194, 17)
        Me.Parcours_chkNomCommence.TabIndex = 6
        Me.Parcours_chkNomCommence.Text = "Si le nom du fichier commence par :"
        Me.Parcours_chkNomCommence.UseVisualStyleBackColor = True
        '
        'Parcours_txtNomCommence
        '
        Me.Parcours_txtNomCommence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Parcours_txtNomCommence.Location = New System.Drawing.Point(215, 19)
        Me.Parcours_txtNomCommence.Name = "Parcours_txtNomCommence"
        Me.Parcours_txtNomCommence.Size = New System.Drawing.Size(504, 20)
        Me.Parcours_txtNomCommence.TabIndex = 5
        '
        'Global_rbActionGlobalesSurFichier
        '
        Me.Global_rbActionGlobalesSurFichier.AutoSize = True
        Me.Global_rbActionGlobalesSurFichier.Checked = True
        Me.Global_rbActionGlobalesSurFichier.Location = New System.Drawing.Point(22, 12)
        Me.Global_rbActionGlobalesSurFichier.Name = "Global_rbActionGlobalesSurFichier"
        Me.Global_rbActionGlobalesSurFichier.Size = New System.Drawing.Size(161, 17)
        Me.Global_rbActionGlobalesSurFichier.TabIndex = 19
        Me.Global_rbActionGlobalesSurFichier.TabStop = True
        Me.Global_rbActionGlobalesSurFichier.Text = "Actions globales sur le fichier"
        Me.Global_rbActionGlobalesSurFichier.UseVisualStyleBackColor = True
        '
        'Global_rbActionParcoursFichier
        '
        Me.Global_rbActionParcoursFichier.AutoSize = True
        Me.Global_rbActionParcoursFichier.Location = New System.Drawing.Point(231, 12)
        Me.Global_rbActionParcoursFichier.Name = "Global_rbActionParcoursFichier"
        Me.Global_rbActionParcoursFichier.Size = New System.Drawing.Size(184, 17)
        Me.Global_rbActionParcoursFichier.TabIndex = 20
        Me.Global_rbActionParcoursFichier.TabStop = True
        Me.Global_rbActionParcoursFichier.Text = "Actions lors du parcours du fichier"
        Me.Global_rbActionParcoursFichier.UseVisualStyleBackColor = True
        '
        'pnlTypeDecoupage
        '
        Me.pnlTypeDecoupage.Controls.Add(Me.rbDecoupageFichierCODA)
        Me.pnlTypeDecoupage.Controls.Add(Me.rbDecoupageFichierExtrait)
        Me.pnlTypeDecoupage.Location = New System.Drawing.Point(135, 120)
        Me.pnlTypeDecoupage.Name = "pnlTypeDecoupage"
        Me.pnlTypeDecoupage.Size = New System.Drawing.Size(217, 28)
        Me.pnlTypeDecoupage.TabIndex = 15
        Me.pnlTypeDecoupage.Visible = False
        '
        'rbDecoupageFichierExtrait
        '
        Me.rbDecoupageFichierExtrait.AutoSize = True
        Me.rbDecoupageFichierExtrait.Checked = True
        Me.rbDecoupageFichierExtrait.Location = New System.Drawing.Point(10, 5)
        Me.rbDecoupageFichierExtrait.Name = "rbFichierExtrait"
        Me.rbDecoupageFichierExtrait.Size = New System.Drawing.Size(95, 17)
        Me.rbDecoupageFichierExtrait.TabIndex = 0
        Me.rbDecoupageFichierExtrait.TabStop = True
        Me.rbDecoupageFichierExtrait.Text = "Fichier d'extrait"
        Me.rbDecoupageFichierExtrait.UseVisualStyleBackColor = True
        '
        'rbDecoupageFichierCODA
        '
        Me.rbDecoupageFichierCODA.AutoSize = True
        Me.rbDecoupageFichierCODA.Location = New System.Drawing.Point(111, 5)
        Me.rbDecoupageFichierCODA.Name = "rbFichierCODA"
        Me.rbDecoupageFichierCODA.Size = New System.Drawing.Size(89, 17)
        Me.rbDecoupageFichierCODA.TabIndex = 1
        Me.rbDecoupageFichierCODA.Text = "Fichier CODA"
        Me.rbDecoupageFichierCODA.UseVisualStyleBackColor = True
        '
        'FormAjoutPerso
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(954, 573)
        Me.Controls.Add(Me.Global_rbActionParcoursFichier)
        Me.Controls.Add(Me.Global_rbActionGlobalesSurFichier)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.sbEnregistrer)
        Me.Controls.Add(Me.sbQuitter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(509, 502)
        Me.Name = "FormAjoutPerso"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ajout / Modification d'une action"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageActionsGlobalesFichier.ResumeLayout(False)
        Me.TabPageActionsGlobalesFichier.PerformLayout()
        Me.TabPageActionsParcoursFichier.ResumeLayout(False)
        Me.TabPageActionsParcoursFichier.PerformLayout()
        CType(Me.Parcours_dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTypeDecoupage.ResumeLayout(False)
        Me.pnlTypeDecoupage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboCondition As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents sbQuitter As System.Windows.Forms.Button
    Friend WithEvents sbEnregistrer As System.Windows.Forms.Button
    Friend WithEvents txtCondition As System.Windows.Forms.TextBox
    Friend WithEvents chkRenommerFichierSansExtension As System.Windows.Forms.CheckBox
    Friend WithEvents txtRenommageSansExtension As System.Windows.Forms.TextBox
    Friend WithEvents chkRenommerExtension As System.Windows.Forms.CheckBox
    Friend WithEvents txtRenommageExtension As System.Windows.Forms.TextBox
    Friend WithEvents rbDeplacer As System.Windows.Forms.RadioButton
    Friend WithEvents rbDupliquer As System.Windows.Forms.RadioButton
    Friend WithEvents sbAjouter As System.Windows.Forms.Button
    Friend WithEvents sbSupprimer As System.Windows.Forms.Button
    Friend WithEvents rbPasDeDeplacementCopie As System.Windows.Forms.RadioButton
    Friend WithEvents chkDecouper As System.Windows.Forms.CheckBox
    Friend WithEvents rtbDossiers As System.Windows.Forms.ListBox
    Friend WithEvents chkConserverFichierOrigine As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageActionsGlobalesFichier As System.Windows.Forms.TabPage
    Friend WithEvents TabPageActionsParcoursFichier As System.Windows.Forms.TabPage
    Friend WithEvents Parcours_chkExtension As System.Windows.Forms.CheckBox
    Friend WithEvents Parcours_txtExtension As System.Windows.Forms.TextBox
    Friend WithEvents Parcours_chkNomContient As System.Windows.Forms.CheckBox
    Friend WithEvents Parcours_txtNomContient As System.Windows.Forms.TextBox
    Friend WithEvents Parcours_chkNomTermine As System.Windows.Forms.CheckBox
    Friend WithEvents Parcours_txtNomTermine As System.Windows.Forms.TextBox
    Friend WithEvents Parcours_chkNomCommence As System.Windows.Forms.CheckBox
    Friend WithEvents Parcours_txtNomCommence As System.Windows.Forms.TextBox
    Friend WithEvents Parcours_sbSupprimer As System.Windows.Forms.Button
    Friend WithEvents Parcours_sbModifier As System.Windows.Forms.Button
    Friend WithEvents Parcours_sbAjouter As System.Windows.Forms.Button
    Friend WithEvents Parcours_dgv As System.Windows.Forms.DataGridView
    Friend WithEvents Global_rbActionGlobalesSurFichier As System.Windows.Forms.RadioButton
    Friend WithEvents Global_rbActionParcoursFichier As System.Windows.Forms.RadioButton
    Friend WithEvents Parcours_chkConserverFichierOrigine As System.Windows.Forms.CheckBox
    Friend WithEvents RawData As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListeDesComptes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DossierDestination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheminDestination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtensionDestination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeAction As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlTypeDecoupage As System.Windows.Forms.Panel
    Friend WithEvents rbDecoupageFichierCODA As System.Windows.Forms.RadioButton
    Friend WithEvents rbDecoupageFichierExtrait As System.Windows.Forms.RadioButton
End Class
