<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormModifCompte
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
		Me.txtCompte = New System.Windows.Forms.TextBox()
		Me.sbOK = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'txtCompte
		'
		Me.txtCompte.Location = New System.Drawing.Point(12, 22)
		Me.txtCompte.Name = "txtCompte"
		Me.txtCompte.Size = New System.Drawing.Size(413, 20)
		Me.txtCompte.TabIndex = 0
		'
		'sbOK
		'
		Me.sbOK.Location = New System.Drawing.Point(448, 20)
		Me.sbOK.Name = "sbOK"
		Me.sbOK.Size = New System.Drawing.Size(75, 23)
		Me.sbOK.TabIndex = 2
		Me.sbOK.Text = "OK"
		Me.sbOK.UseVisualStyleBackColor = True
		'
		'FormModifCompte
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(535, 55)
		Me.Controls.Add(Me.sbOK)
		Me.Controls.Add(Me.txtCompte)
		Me.KeyPreview = True
		Me.Name = "FormModifCompte"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Mise à jour du compte"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents txtCompte As System.Windows.Forms.TextBox
	Friend WithEvents sbOK As System.Windows.Forms.Button
End Class
