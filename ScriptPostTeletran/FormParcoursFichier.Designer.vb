<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormParcoursFichier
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboListeComptes = New System.Windows.Forms.ComboBox()
        Me.chkListeComptesAExclure = New System.Windows.Forms.CheckBox()
        Me.chkDossierDestination = New System.Windows.Forms.CheckBox()
        Me.txtDossierDestination = New System.Windows.Forms.TextBox()
        Me.sbDossierDestination = New System.Windows.Forms.Button()
        Me.chkNomFichierDestination = New System.Windows.Forms.CheckBox()
        Me.txtNomFichierDestination = New System.Windows.Forms.TextBox()
        Me.sbChampDynamique = New System.Windows.Forms.Button()
        Me.chkExtensionDestination = New System.Windows.Forms.CheckBox()
        Me.txtExtensionDestination = New System.Windows.Forms.TextBox()
        Me.rbEcraserFichierExistant = New System.Windows.Forms.RadioButton()
        Me.rbEcrireALaSuite = New System.Windows.Forms.RadioButton()
        Me.sbEnregistrer = New System.Windows.Forms.Button()
        Me.sbQuitter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Liste de comptes :"
        Me.Label1.AutoSize = True
        '
        'cboListeComptes
        '
        Me.cboListeComptes.Location = New System.Drawing.Point(190, 15)
        Me.cboListeComptes.Name = "cboListeComptes"
        Me.cboListeComptes.Size = New System.Drawing.Size(250, 21)
        Me.cboListeComptes.TabIndex = 1
        Me.cboListeComptes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboListeComptes.FormattingEnabled = True
        '
        'chkListeComptesAExclure
        '
        Me.chkListeComptesAExclure.Location = New System.Drawing.Point(12, 45)
        Me.chkListeComptesAExclure.Name = "chkListeComptesAExclure"
        Me.chkListeComptesAExclure.Size = New System.Drawing.Size(330, 17)
        Me.chkListeComptesAExclure.TabIndex = 2
        Me.chkListeComptesAExclure.Text = "Exclure les comptes de cette liste (traiter tous les autres)"
        Me.chkListeComptesAExclure.AutoSize = True
        Me.chkListeComptesAExclure.UseVisualStyleBackColor = True
        '
        'chkDossierDestination
        '
        Me.chkDossierDestination.Location = New System.Drawing.Point(12, 77)
        Me.chkDossierDestination.Name = "chkDossierDestination"
        Me.chkDossierDestination.Size = New System.Drawing.Size(150, 17)
        Me.chkDossierDestination.TabIndex = 3
        Me.chkDossierDestination.Text = "Dossier de destination :"
        Me.chkDossierDestination.AutoSize = True
        Me.chkDossierDestination.UseVisualStyleBackColor = True
        '
        'txtDossierDestination
        '
        Me.txtDossierDestination.Location = New System.Drawing.Point(190, 75)
        Me.txtDossierDestination.Name = "txtDossierDestination"
        Me.txtDossierDestination.Size = New System.Drawing.Size(250, 20)
        Me.txtDossierDestination.TabIndex = 4
        '
        'sbDossierDestination
        '
        Me.sbDossierDestination.Location = New System.Drawing.Point(446, 73)
        Me.sbDossierDestination.Name = "sbDossierDestination"
        Me.sbDossierDestination.Size = New System.Drawing.Size(75, 23)
        Me.sbDossierDestination.TabIndex = 5
        Me.sbDossierDestination.Text = "Parcourir ..."
        Me.sbDossierDestination.UseVisualStyleBackColor = True
        '
        'chkNomFichierDestination
        '
        Me.chkNomFichierDestination.Location = New System.Drawing.Point(12, 107)
        Me.chkNomFichierDestination.Name = "chkNomFichierDestination"
        Me.chkNomFichierDestination.Size = New System.Drawing.Size(170, 17)
        Me.chkNomFichierDestination.TabIndex = 6
        Me.chkNomFichierDestination.Text = "Nom du fichier (sans extension) :"
        Me.chkNomFichierDestination.AutoSize = True
        Me.chkNomFichierDestination.UseVisualStyleBackColor = True
        '
        'txtNomFichierDestination
        '
        Me.txtNomFichierDestination.Location = New System.Drawing.Point(190, 105)
        Me.txtNomFichierDestination.Name = "txtNomFichierDestination"
        Me.txtNomFichierDestination.Size = New System.Drawing.Size(250, 20)
        Me.txtNomFichierDestination.TabIndex = 7
        '
        'sbChampDynamique
        '
        Me.sbChampDynamique.Location = New System.Drawing.Point(446, 103)
        Me.sbChampDynamique.Name = "sbChampDynamique"
        Me.sbChampDynamique.Size = New System.Drawing.Size(75, 23)
        Me.sbChampDynamique.TabIndex = 8
        Me.sbChampDynamique.Text = "Champ ..."
        Me.sbChampDynamique.UseVisualStyleBackColor = True
        '
        'chkExtensionDestination
        '
        Me.chkExtensionDestination.Location = New System.Drawing.Point(12, 137)
        Me.chkExtensionDestination.Name = "chkExtensionDestination"
        Me.chkExtensionDestination.Size = New System.Drawing.Size(150, 17)
        Me.chkExtensionDestination.TabIndex = 9
        Me.chkExtensionDestination.Text = "Extension (ex. : .EXT) :"
        Me.chkExtensionDestination.AutoSize = True
        Me.chkExtensionDestination.UseVisualStyleBackColor = True
        '
        'txtExtensionDestination
        '
        Me.txtExtensionDestination.Location = New System.Drawing.Point(190, 135)
        Me.txtExtensionDestination.Name = "txtExtensionDestination"
        Me.txtExtensionDestination.Size = New System.Drawing.Size(80, 20)
        Me.txtExtensionDestination.TabIndex = 10
        '
        'rbEcraserFichierExistant
        '
        Me.rbEcraserFichierExistant.Location = New System.Drawing.Point(12, 172)
        Me.rbEcraserFichierExistant.Name = "rbEcraserFichierExistant"
        Me.rbEcraserFichierExistant.Size = New System.Drawing.Size(170, 17)
        Me.rbEcraserFichierExistant.TabIndex = 11
        Me.rbEcraserFichierExistant.Text = "Ecraser le fichier existant"
        Me.rbEcraserFichierExistant.AutoSize = True
        Me.rbEcraserFichierExistant.Checked = True
        Me.rbEcraserFichierExistant.TabStop = True
        Me.rbEcraserFichierExistant.UseVisualStyleBackColor = True
        '
        'rbEcrireALaSuite
        '
        Me.rbEcrireALaSuite.Location = New System.Drawing.Point(190, 172)
        Me.rbEcrireALaSuite.Name = "rbEcrireALaSuite"
        Me.rbEcrireALaSuite.Size = New System.Drawing.Size(170, 17)
        Me.rbEcrireALaSuite.TabIndex = 12
        Me.rbEcrireALaSuite.Text = "Ecrire à la suite du fichier"
        Me.rbEcrireALaSuite.AutoSize = True
        Me.rbEcrireALaSuite.UseVisualStyleBackColor = True
        '
        'sbEnregistrer
        '
        Me.sbEnregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbEnregistrer.Location = New System.Drawing.Point(365, 210)
        Me.sbEnregistrer.Name = "sbEnregistrer"
        Me.sbEnregistrer.Size = New System.Drawing.Size(75, 23)
        Me.sbEnregistrer.TabIndex = 13
        Me.sbEnregistrer.Text = "Enregistrer"
        Me.sbEnregistrer.UseVisualStyleBackColor = True
        '
        'sbQuitter
        '
        Me.sbQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbQuitter.Location = New System.Drawing.Point(446, 210)
        Me.sbQuitter.Name = "sbQuitter"
        Me.sbQuitter.Size = New System.Drawing.Size(75, 23)
        Me.sbQuitter.TabIndex = 14
        Me.sbQuitter.Text = "Quitter"
        Me.sbQuitter.UseVisualStyleBackColor = True
        '
        'FormParcoursFichier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 245)
        Me.Controls.Add(Me.sbQuitter)
        Me.Controls.Add(Me.sbEnregistrer)
        Me.Controls.Add(Me.rbEcrireALaSuite)
        Me.Controls.Add(Me.rbEcraserFichierExistant)
        Me.Controls.Add(Me.txtExtensionDestination)
        Me.Controls.Add(Me.chkExtensionDestination)
        Me.Controls.Add(Me.sbChampDynamique)
        Me.Controls.Add(Me.txtNomFichierDestination)
        Me.Controls.Add(Me.chkNomFichierDestination)
        Me.Controls.Add(Me.sbDossierDestination)
        Me.Controls.Add(Me.txtDossierDestination)
        Me.Controls.Add(Me.chkDossierDestination)
        Me.Controls.Add(Me.chkListeComptesAExclure)
        Me.Controls.Add(Me.cboListeComptes)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormParcoursFichier"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Action lors du parcours du fichier"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboListeComptes As System.Windows.Forms.ComboBox
    Friend WithEvents chkListeComptesAExclure As System.Windows.Forms.CheckBox
    Friend WithEvents chkDossierDestination As System.Windows.Forms.CheckBox
    Friend WithEvents txtDossierDestination As System.Windows.Forms.TextBox
    Friend WithEvents sbDossierDestination As System.Windows.Forms.Button
    Friend WithEvents chkNomFichierDestination As System.Windows.Forms.CheckBox
    Friend WithEvents txtNomFichierDestination As System.Windows.Forms.TextBox
    Friend WithEvents sbChampDynamique As System.Windows.Forms.Button
    Friend WithEvents chkExtensionDestination As System.Windows.Forms.CheckBox
    Friend WithEvents txtExtensionDestination As System.Windows.Forms.TextBox
    Friend WithEvents rbEcraserFichierExistant As System.Windows.Forms.RadioButton
    Friend WithEvents rbEcrireALaSuite As System.Windows.Forms.RadioButton
    Friend WithEvents sbEnregistrer As System.Windows.Forms.Button
    Friend WithEvents sbQuitter As System.Windows.Forms.Button
End Class
