''' <summary>
''' Lets the user pick one dynamic field from the list supplied by General.GetListeChampsDynamiques,
''' shown as key/value rows in a grid, and hands the picked key back through the form's Tag before
''' closing. A caller reads Tag after the dialog closes. Quitting or pressing Escape leaves Tag
''' unset, and double-clicking the grid runs the same selection path as the add button.
''' </summary>
Public Class FormAjoutChampDynamique

    Private Sub FormAjoutChampDynamique_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ListeChamps As Dictionary(Of String, String) = General.GetListeChampsDynamiques()
        For Each kvp As KeyValuePair(Of String, String) In ListeChamps
            DataGridView1.Rows.Add(kvp.Key, kvp.Value)
        Next
    End Sub

    Private Sub sbAjouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbAjouter.Click
        If DataGridView1.SelectedCells.Count = 0 Then
            MessageBox.Show("Veuillez indiquer un champ dynamique à ajouter", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The row of the first selected cell decides the choice, so clicking either column picks
        ' that row's key from column 0.
        Dim indexRowSelected As Integer = DataGridView1.SelectedCells(0).RowIndex
        If indexRowSelected < 0 Then
            MessageBox.Show("Veuillez indiquer un champ dynamique à ajouter", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim code As String = General.TransformeCStr(DataGridView1.Rows(indexRowSelected).Cells(0).Value, False, True)
        Me.Tag = code

        Close()
    End Sub

    Private Sub sbQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbQuitter.Click
        Close()
    End Sub

    Private Sub FormAjoutChampDynamique_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        sbAjouter_Click(Nothing, Nothing)
    End Sub
End Class
