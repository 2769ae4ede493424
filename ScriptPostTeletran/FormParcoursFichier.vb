''' <summary>
''' Dialog for one "parcours" sub-rule of FormAjoutPerso: which account list, where and under which
''' name and extension the per-account files go, overwrite or append. On save the sub-rule is put
''' in Tag as an ElementsFormParcoursFichier and the form closes; quitting leaves Tag unset.
''' </summary>
Public Class FormParcoursFichier

    ''' <summary>
    ''' Fills the account-list combo from the settings before anything else, then runs GererCoches
    ''' once so each optional text box and button starts enabled only if its check box is ticked.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ChargerListesComptes()
        GererCoches()
    End Sub

    ''' <summary>
    ''' Constructor for editing: rawXml is the XML of a saved ElementsFormParcoursFichier.
    ''' </summary>
    Public Sub New(rawXml As String)
        ' Chaining to the default constructor first puts the saved list names in the combo before
        ' SelectedItem is set from the rule.
        Me.New()
        Dim elts As ElementsFormParcoursFichier = DirectCast(General.DeserializeXMLToObject(rawXml, GetType(ElementsFormParcoursFichier)), ElementsFormParcoursFichier)
        ' If deserialisation gives Nothing, the dialog stays as a blank new sub-rule, not an
        ' error.
        If elts Is Nothing Then Exit Sub
        With elts
            Me.cboListeComptes.SelectedItem = .cboListeComptes
            Me.chkListeComptesAExclure.Checked = .chkListeComptesAExclure
            ' Each change to one of these three check boxes fires CheckedChanged and so
            ' GererCoches, which enables the matching text box to fit the restored state.
            Me.chkDossierDestination.Checked = .chkDossierDestination
            Me.txtDossierDestination.Text = .txtDossierDestination
            Me.chkNomFichierDestination.Checked = .chkNomFichierDestination
            Me.txtNomFichierDestination.Text = .txtNomFichierDestination
            Me.chkExtensionDestination.Checked = .chkExtensionDestination
            Me.txtExtensionDestination.Text = .txtExtensionDestination
            ' Only rbEcrireALaSuite is read back, and the overwrite button is set to its opposite,
            ' so a saved rule with both flags False reopens on overwrite.
            Me.rbEcrireALaSuite.Checked = .rbEcrireALaSuite
            Me.rbEcraserFichierExistant.Checked = Not .rbEcrireALaSuite
        End With
    End Sub

    ''' <summary>
    ''' Offers the names of the account lists saved by Form1 (key dtListeCompte).
    ''' </summary>
    Private Sub ChargerListesComptes()
        ' The setting holds a Base64 DataSet XML written by the account-list editor; an absent or
        ' empty key leaves the combo empty, and sbEnregistrer will then refuse to save.
        Dim strDatatable As String = New FileIni().Read("dtListeCompte", "")
        If String.IsNullOrEmpty(strDatatable) Then Exit Sub
        Dim ds As New DataSet
        Using sR As IO.Stream = General.GenerateStreamFromStringB64(strDatatable)
            ds.ReadXml(sR)
        End Using
        ' Only the first table is read, and only its "Nom" column.
        If ds.Tables.Count = 0 Then Exit Sub
        For Each row As DataRow In ds.Tables(0).Rows
            Dim nom As String = General.TransformeCStr(row("Nom"))
            ' A name that occurs twice is listed once.
            If Not cboListeComptes.Items.Contains(nom) Then cboListeComptes.Items.Add(nom)
        Next
    End Sub

    ''' <summary>
    ''' Also called directly from the constructor. Each check box drives its own text box; the
    ''' folder button follows the folder box and the dynamic-field button follows the name box.
    ''' </summary>
    Private Sub GererCoches() Handles chkDossierDestination.CheckedChanged, chkNomFichierDestination.CheckedChanged, chkExtensionDestination.CheckedChanged
        txtDossierDestination.Enabled = chkDossierDestination.Checked
        sbDossierDestination.Enabled = chkDossierDestination.Checked
        txtNomFichierDestination.Enabled = chkNomFichierDestination.Checked
        sbChampDynamique.Enabled = chkNomFichierDestination.Checked
        txtExtensionDestination.Enabled = chkExtensionDestination.Checked
    End Sub

    Private Sub sbDossierDestination_Click(sender As Object, e As EventArgs) Handles sbDossierDestination.Click
        Using formSelectDossier As New FormAjoutDossier
            formSelectDossier.ShowDialog()
            ' The folder dialog returns its choice in Tag; an empty result leaves the current
            ' folder text unchanged.
            Dim dossier As String = General.TransformeCStr(formSelectDossier.Tag, False, True)
            If Not String.IsNullOrEmpty(dossier) Then txtDossierDestination.Text = dossier
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the chosen dynamic field, such as [&amp;NC], at the caret of the file name.
    ''' </summary>
    Private Sub sbChampDynamique_Click(sender As Object, e As EventArgs) Handles sbChampDynamique.Click
        Using formChamp As New FormAjoutChampDynamique
            formChamp.ShowDialog()
            Dim champ As String = General.TransformeCStr(formChamp.Tag, False, True)
            ' SelectedText replaces any highlighted text, or inserts at the caret when nothing is
            ' selected.
            If Not String.IsNullOrEmpty(champ) Then txtNomFichierDestination.SelectedText = champ
        End Using
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, which focuses the field and keeps the
    ''' dialog open with Tag unchanged. The folder must exist when the dialog is saved, and only
    ''' when its box is ticked. Text in an unticked section is still saved.
    ''' </summary>
    Private Sub sbEnregistrer_Click(sender As Object, e As EventArgs) Handles sbEnregistrer.Click
        If String.IsNullOrEmpty(cboListeComptes.Text) Then
            MessageBox.Show("Veuillez choisir une liste de comptes", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboListeComptes.Focus()
        ElseIf chkDossierDestination.Checked AndAlso String.IsNullOrEmpty(txtDossierDestination.Text) Then
            MessageBox.Show("Veuillez renseigner le dossier de destination", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtDossierDestination.Focus()
        ElseIf chkDossierDestination.Checked AndAlso Not IO.Directory.Exists(txtDossierDestination.Text) Then
            MessageBox.Show("Le dossier '" & txtDossierDestination.Text & "' n'existe pas ou n'est pas accessible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtDossierDestination.Focus()
        ElseIf chkNomFichierDestination.Checked AndAlso String.IsNullOrEmpty(txtNomFichierDestination.Text) Then
            MessageBox.Show("Veuillez renseigner le nom du fichier de destination", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtNomFichierDestination.Focus()
        ElseIf chkExtensionDestination.Checked AndAlso String.IsNullOrEmpty(txtExtensionDestination.Text) Then
            MessageBox.Show("Veuillez renseigner l'extension de destination", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtExtensionDestination.Focus()
        Else
            ' General appends the extension as it stands, so it is stored with its leading dot.
            Dim extension As String = txtExtensionDestination.Text
            ' For example "txt" becomes ".txt" and ".TXT" stays as it is; an empty extension stays
            ' empty.
            If Not String.IsNullOrEmpty(extension) AndAlso Not extension.StartsWith(".") Then extension = "." & extension
            ' Both radio flags are stored, but the editing constructor rebuilds the pair from
            ' rbEcrireALaSuite alone.
            Me.Tag = New ElementsFormParcoursFichier With {
                .cboListeComptes = cboListeComptes.Text,
                .chkListeComptesAExclure = chkListeComptesAExclure.Checked,
                .chkDossierDestination = chkDossierDestination.Checked,
                .txtDossierDestination = txtDossierDestination.Text,
                .chkNomFichierDestination = chkNomFichierDestination.Checked,
                .txtNomFichierDestination = txtNomFichierDestination.Text,
                .chkExtensionDestination = chkExtensionDestination.Checked,
                .txtExtensionDestination = extension,
                .rbEcraserFichierExistant = rbEcraserFichierExistant.Checked,
                .rbEcrireALaSuite = rbEcrireALaSuite.Checked}
            ' Tag is filled before Close, so it is already set once the dialog has closed.
            Me.Close()
        End If
    End Sub

    Private Sub sbQuitter_Click(sender As Object, e As EventArgs) Handles sbQuitter.Click
        ' Answering No keeps the dialog open with its edits.
        If MessageBox.Show("Quitter sans enregistrer ?", "Quitter sans enregistrer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub FormParcoursFichier_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape goes through the same confirmation as the Quit button.
        If e.KeyCode = Keys.Escape Then sbQuitter_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' What this dialog returns and reloads, XML-serialised into the RawData column of the rule.
    ''' </summary>
    Public Class ElementsFormParcoursFichier
        ''' <summary>
        ''' The property names match the controls they are copied from. The constructor and
        ''' sbEnregistrer map them by hand, so adding a field means editing both.
        ''' </summary>
        Public Property cboListeComptes As String
        Public Property chkListeComptesAExclure As Boolean
        Public Property chkDossierDestination As Boolean
        Public Property txtDossierDestination As String
        Public Property chkNomFichierDestination As Boolean
        Public Property txtNomFichierDestination As String
        Public Property chkExtensionDestination As Boolean
        Public Property txtExtensionDestination As String
        Public Property rbEcraserFichierExistant As Boolean
        Public Property rbEcrireALaSuite As Boolean
    End Class

End Class
