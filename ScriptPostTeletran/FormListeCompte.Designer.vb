<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormListeCompte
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormListeCompte))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNomListe = New System.Windows.Forms.TextBox()
        Me.sbQuitter = New System.Windows.Forms.Button()
        Me.sbEnregistrer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sbAdd = New System.Windows.Forms.Button()
        Me.lbComptes = New System.Windows.Forms.ListBox()
        Me.txtToAdd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.sbRemove = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nom de la liste :"
        '
        'txtNomListe
        '
        Me.txtNomListe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomListe.Location = New System.Drawing.Point(114, 26)
        Me.txtNomListe.Name = "txtNomListe"
        Me.txtNomListe.Size = New System.Drawing.Size(409, 20)
        Me.txtNomListe.TabIndex = 1
        '
        'sbQuitter
        '
        Me.sbQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbQuitter.Location = New System.Drawing.Point(448, 311)
        Me.sbQuitter.Name = "sbQuitter"
        Me.sbQuitter.Size = New System.Drawing.Size(75, 23)
        Me.sbQuitter.TabIndex = 4
        Me.sbQuitter.Text = "Quitter"
        Me.sbQuitter.UseVisualStyleBackColor = True
        '
        'sbEnregistrer
        '
        Me.sbEnregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbEnregistrer.Location = New System.Drawing.Point(367, 311)
        Me.sbEnregistrer.Name = "sbEnregistrer"
        Me.sbEnregistrer.Size = New System.Drawing.Size(75, 23)
        Me.sbEnregistrer.TabIndex = 3
        Me.sbEnregistrer.Text = "Enregistrer"
        Me.sbEnregistrer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Liste des comptes :"
        '
        'sbAdd
        '
        Me.sbAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbAdd.Location = New System.Drawing.Point(448, 74)
        Me.sbAdd.Name = "sbAdd"
        Me.sbAdd.Size = New System.Drawing.Size(75, 23)
        Me.sbAdd.TabIndex = 5
        Me.sbAdd.Text = "Ajouter"
        Me.sbAdd.UseVisualStyleBackColor = True
        '
        'lbComptes
        '
        Me.lbComptes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbComptes.FormattingEnabled = True
        Me.lbComptes.Location = New System.Drawing.Point(15, 138)
        Me.lbComptes.Name = "lbComptes"
        Me.lbComptes.Size = New System.Drawing.Size(508, 160)
        Me.lbComptes.TabIndex = 7
        '
        'txtToAdd
        '
        Me.txtToAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtToAdd.Location = New System.Drawing.Point(114, 76)
        Me.txtToAdd.Name = "txtToAdd"
        Me.txtToAdd.Size = New System.Drawing.Size(328, 20)
        Me.txtToAdd.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Compte à ajouter : "
        '
        'sbRemove
        '
        Me.sbRemove.BackgroundImage = My.Resources.Resources.ic_delete
        Me.sbRemove.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.sbRemove.Location = New System.Drawing.Point(500, 112)
        Me.sbRemove.Name = "sbRemove"
        Me.sbRemove.Size = New System.Drawing.Size(23, 23)
        Me.sbRemove.TabIndex = 6
        Me.sbRemove.UseVisualStyleBackColor = True
        '
        'FormListeCompte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(535, 346)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtToAdd)
        Me.Controls.Add(Me.lbComptes)
        Me.Controls.Add(Me.sbRemove)
        Me.Controls.Add(Me.sbAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.sbEnregistrer)
        Me.Controls.Add(Me.sbQuitter)
        Me.Controls.Add(Me.txtNomListe)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormListeCompte"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ajout / Modification d'une liste de comptes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNomListe As System.Windows.Forms.TextBox
    Friend WithEvents sbQuitter As System.Windows.Forms.Button
    Friend WithEvents sbEnregistrer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents sbAdd As System.Windows.Forms.Button
    Friend WithEvents sbRemove As System.Windows.Forms.Button
    Friend WithEvents lbComptes As System.Windows.Forms.ListBox
    Friend WithEvents txtToAdd As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
