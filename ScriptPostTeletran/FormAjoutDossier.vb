''' <summary>
''' Collects a folder path, typed or chosen through the browse dialog, checks it and returns it
''' through the form's Tag when the user confirms. The add handler is the only route that sets a
''' result. Tag is set only after the path is non-empty, passes General.IsCheminValide, and either
''' exists or is accepted by the user. Quitting or cancelling closes with Tag unset. Pressing Enter
''' in the text box runs the same handler.
''' </summary>
Public Class FormAjoutDossier

    Private Sub sbParcourir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbParcourir.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtFolder.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub sbQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbQuitter.Click
        Close()
    End Sub

    Private Sub sbAjouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbAjouter.Click
        Try
            If String.IsNullOrEmpty(txtFolder.Text) Then
                MessageBox.Show("Veuillez indiquer un dossier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If Not General.IsCheminValide(txtFolder.Text) Then
                MessageBox.Show("Le chemin indiqué est invalide, veuillez le corriger", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' For a missing folder, Yes creates it before returning the path, No returns the path
            ' without creating it, and Cancel closes without a result.
            If Not IO.Directory.Exists(txtFolder.Text) Then
                Dim dr As DialogResult = MessageBox.Show("Le dossier '" & txtFolder.Text & "' semble inexistant ou inaccessible, souhaitez-vous le créer ? (Oui pour le créer, Non pour continuer sans le créer, ou bien Annuler pour annuler l'opération)", "Attention", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dr = DialogResult.Yes Then
                    Try
                        IO.Directory.CreateDirectory(txtFolder.Text)
                        Me.Tag = txtFolder.Text
                        Close()
                    Catch ex As Exception
                        ' A failed creation keeps the dialog open so the path can be corrected
                        ' before trying again.
                        MessageBox.Show("Erreur lors de la création du dossier : " & ex.Message & ex.StackTrace, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                ElseIf dr = DialogResult.No Then
                    Me.Tag = txtFolder.Text
                    Close()
                Else
                    Close()
                End If
            Else
                Me.Tag = txtFolder.Text
                Close()
            End If
        Catch ex As Exception
            ' Any exception raised by the checks also leaves the dialog open, showing the message
            ' and asking for a valid path.
            MessageBox.Show(String.Format("Erreur : {0}{1}Veuillez indiquer un chemin valide", ex.Message, vbCrLf), "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub FormAjoutDossier_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

    Private Sub txtFolder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFolder.KeyDown
        If e.KeyCode = Keys.Enter Then
            sbAjouter_Click(Nothing, Nothing)
        End If
    End Sub
End Class
