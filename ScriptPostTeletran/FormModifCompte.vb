Public Class FormModifCompte

	Sub New(stroldCompte As String)
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
		Me.txtCompte.Text = stroldCompte
	End Sub

	''' <summary>
	''' Escape leaves Tag unset, which the caller treats as a cancel.
	''' </summary>
	Private Sub FormModifCompte_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then
			Me.Close()
		ElseIf e.KeyCode = Keys.Enter Then
			' The text is returned as typed; cleaning happens only on save.
			Me.Tag = Me.txtCompte.Text
			Me.Close()
		End If
	End Sub

	Private Sub sbOK_Click(sender As Object, e As EventArgs) Handles sbOK.Click
		Me.Tag = Me.txtCompte.Text
		Me.Close()
	End Sub
End Class
