' Lets the user edit a named list of account numbers and hands the result back through the form's
' Tag. The two-argument constructor preloads an existing list and locks its name. The add, remove
' and double-click edit handlers change the list box directly. Saving cleans and deduplicates the
' entries and stores them as an ElementsFormListeCompte in Tag, while quitting leaves Tag unset,
' so the caller can tell a save from a cancel.
Imports System.Windows.Forms
Public Class FormListeCompte
	Sub New()
		' Cet appel est requis par le concepteur.
		InitializeComponent()
		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
	End Sub
	Sub New(ByVal Nom As String, ByVal Liste As String)
		' Cet appel est requis par le concepteur.
		InitializeComponent()
		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
		Me.txtNomListe.Text = Nom
		' The text is split on the newline value, and any line-break characters left in an item
		' are stripped again at save time.
		For Each item As String In Liste.Split(Environment.NewLine)
			Me.lbComptes.Items.Add(item)
		Next
		Me.txtNomListe.Enabled = False
	End Sub

	''' <summary>
	''' Holds the saved result: the list name, and the accounts joined by newlines.
	''' </summary>
	Public Class ElementsFormListeCompte
		Public Property Nom As String
		Public Property ListeCompte As String
	End Class

	Private Sub sbQuitter_Click(sender As Object, e As EventArgs) Handles sbQuitter.Click
		If MessageBox.Show("Quitter sans enregistrer ?", "Quitter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
			Me.Close()
		End If
	End Sub

	Private Sub sbEnregistrer_Click(sender As Object, e As EventArgs) Handles sbEnregistrer.Click
		If String.IsNullOrEmpty(Me.txtNomListe.Text) Then
			MessageBox.Show("Vous devez renseigner un nom de liste", "Renseigner un nom", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Me.txtNomListe.Focus()
		ElseIf Me.lbComptes.Items.Count = 0 Then
			MessageBox.Show("Vous devez renseigner au moins un numéro de compte", "Renseigner un numéro de compte", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Me.txtToAdd.Focus()
		Else
			Dim FormResult = New ElementsFormListeCompte
			FormResult.Nom = Me.txtNomListe.Text
			Dim ListeTemp = New List(Of String)
			For Each item As String In Me.lbComptes.Items
				item = item.Replace(Environment.NewLine, "")
				item = item.Replace(vbCrLf, "")
				item = item.Replace(vbCr, "")
				item = item.Replace(vbLf, "")
				' VB strings have no escapes, so these two lines remove the literal two-character
				' text backslash-r and backslash-n.
				item = item.Replace("\r", "")
				item = item.Replace("\n", "")
				item = item.Replace(" ", "")
				item = item.Trim
				' Items that match after cleaning are merged, so "12 34" and "1234" both save as a
				' single "1234".
				If Not String.IsNullOrEmpty(item) AndAlso Not ListeTemp.Contains(item) Then ListeTemp.Add(item)
			Next
			FormResult.ListeCompte = String.Join(Environment.NewLine, ListeTemp.ToArray)
			Me.Tag = FormResult
			Me.Close()
		End If
	End Sub

	Private Sub FormListeCompte_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then
			' Escape goes through the same confirmation as the Quit button.
			sbQuitter_Click(Nothing, Nothing)
		End If
	End Sub

	Private Sub sbAdd_Click(sender As Object, e As EventArgs) Handles sbAdd.Click
		If String.IsNullOrEmpty(Me.txtToAdd.Text) Then Exit Sub
		' The match is exact, so "1234" and "1234 " can both be added until save merges them.
		If Not Me.lbComptes.Items.Contains(Me.txtToAdd.Text) Then
			Me.lbComptes.Items.Add(Me.txtToAdd.Text)
		End If
	End Sub

	Private Sub sbRemove_Click(sender As Object, e As EventArgs) Handles sbRemove.Click
		Dim SelectedItems As ListBox.SelectedObjectCollection = Me.lbComptes.SelectedItems
		' Going backwards keeps the indices not yet visited valid after each RemoveAt.
		For index As Integer = Me.lbComptes.Items.Count - 1 To 0 Step -1
			Dim item As String = CStr(Me.lbComptes.Items(index))
			If SelectedItems.Contains(item) Then
				Me.lbComptes.Items.RemoveAt(index)
			End If
		Next
	End Sub

	Private Sub lbComptes_DoubleClick(sender As Object, e As EventArgs) Handles lbComptes.DoubleClick
		Dim index As Integer = Me.lbComptes.SelectedIndex
		If index < 0 Then Exit Sub
		Dim value As String = CStr(Me.lbComptes.Items(index))
		Using frm As New FormModifCompte(value)
			frm.ShowDialog()
			Dim NewCompte As String = CStr(frm.Tag)
			' FormModifCompte sets Tag only on OK or Enter, so closing it with Escape leaves the
			' item unchanged.
			If Not String.IsNullOrEmpty(NewCompte) Then
				If index >= 0 Then Me.lbComptes.Items(index) = NewCompte
			End If
		End Using
	End Sub

End Class
