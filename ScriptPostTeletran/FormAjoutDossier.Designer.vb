<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAjoutDossier
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAjoutDossier))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.sbQuitter = New System.Windows.Forms.Button
        Me.sbAjouter = New System.Windows.Forms.Button
        Me.sbParcourir = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Veuillez indiquer le dossier à ajouter :"
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.Location = New System.Drawing.Point(15, 41)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(366, 20)
        Me.txtFolder.TabIndex = 1
        '
        'sbQuitter
        '
        Me.sbQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbQuitter.Location = New System.Drawing.Point(387, 82)
        Me.sbQuitter.Name = "sbQuitter"
        Me.sbQuitter.Size = New System.Drawing.Size(75, 23)
        Me.sbQuitter.TabIndex = 2
        Me.sbQuitter.Text = "Quitter"
        Me.sbQuitter.UseVisualStyleBackColor = True
        '
        'sbAjouter
        '
        Me.sbAjouter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbAjouter.Location = New System.Drawing.Point(306, 82)
        Me.sbAjouter.Name = "sbAjouter"
        Me.sbAjouter.Size = New System.Drawing.Size(75, 23)
        Me.sbAjouter.TabIndex = 3
        Me.sbAjouter.Text = "Ajouter"
        Me.sbAjouter.UseVisualStyleBackColor = True
        '
        'sbParcourir
        '
        Me.sbParcourir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbParcourir.Location = New System.Drawing.Point(387, 39)
        Me.sbParcourir.Name = "sbParcourir"
        Me.sbParcourir.Size = New System.Drawing.Size(72, 23)
        Me.sbParcourir.TabIndex = 4
        Me.sbParcourir.Text = "Parcourir ..."
        Me.sbParcourir.UseVisualStyleBackColor = True
        '
        'FormAjoutDossier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 117)
        Me.Controls.Add(Me.sbParcourir)
        Me.Controls.Add(Me.sbAjouter)
        Me.Controls.Add(Me.sbQuitter)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(490, 156)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(490, 156)
        Me.Name = "FormAjoutDossier"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ajouter un dossier :"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents sbQuitter As System.Windows.Forms.Button
    Friend WithEvents sbAjouter As System.Windows.Forms.Button
    Friend WithEvents sbParcourir As System.Windows.Forms.Button
End Class
