' Collects one custom file-handling rule in a modal dialog and returns it through the form's Tag
' as an ElementsFormAjoutPerso object. The caller can pass that object back in as XML to edit an
' existing rule. Two modes are offered. Global actions apply a condition, then splitting,
' renaming, keeping the original, and moving or copying into a list of folders. A per-file scan
' uses action rows held in _dtParcoursFichiers, each edited in FormParcoursFichier. A pair of
' radio buttons picks the mode and switches a tab control whose headers are hidden; saving
' validates only the chosen mode before filling the result, setting Tag and closing, and
' ElementsFormAjoutPerso.ToString turns a saved rule into a readable French summary.
Imports System.Windows.Forms

Public Class FormAjoutPerso

#Region "Variables / Constructeur"
    ''' <summary>
    ''' Set to True only by the constructor that loads existing content; the blank constructor
    ''' leaves it False.
    ''' </summary>
    Private _isModification As Boolean = False
    ''' <summary>
    ''' Scan-mode action rows bound to Parcours_dgv. The add and edit handlers create the columns
    ''' lazily in the order RawData, ListeDesComptes, DossierDestination, CheminDestination,
    ''' ExtensionDestination, TypeAction, and Modifier and ToString read them by position, so that
    ''' order must be kept.
    ''' </summary>
    Private _dtParcoursFichiers As DataTable = New DataTable()

    ''' <summary>
    ''' Blank form for a new rule; running the combo handler once sets the enabled state of
    ''' txtCondition for whatever the combo shows at start.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        cboCondition_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Edit form. Content is the XML of an ElementsFormAjoutPerso, and only the controls of the
    ''' mode it records are filled, so the other tab keeps its designer defaults.
    ''' </summary>
    Public Sub New(ByVal Content As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        _isModification = True

        ' Any exception from deserialising is not caught in this constructor and reaches the code
        ' creating the form.
        Dim elementsForm As ElementsFormAjoutPerso = DirectCast(General.DeserializeXMLToObject(Content, GetType(ElementsFormAjoutPerso)), ElementsFormAjoutPerso)
        With elementsForm

            ' Both radio buttons are set explicitly; the change raises
            ' Global_rbActionGlobalesSurFichier_CheckedChanged, which brings up the matching tab
            ' page.
            If .Global_rbActionGlobalesSurFichier Then
                Me.Global_rbActionGlobalesSurFichier.Checked = True
                Me.Global_rbActionParcoursFichier.Checked = False

                ' The combo is assigned before txtCondition because changing the combo text can
                ' raise SelectedIndexChanged, whose handler empties txtCondition; the reverse
                ' order would lose the stored condition.
                Me.cboCondition.Text = .cboCondition
                Me.txtCondition.Text = .txtCondition

                Me.chkDecouper.Checked = .chkDecoupage
                ' The CODA radio is only checked for CODA; for Extraits the split-type radios keep
                ' their designer state.
                If .Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.CODA Then
                    Me.rbDecoupageFichierCODA.Checked = True
                End If

                Me.chkRenommerExtension.Checked = .chkRenommerExtension
                Me.chkRenommerFichierSansExtension.Checked = .chkRenommerFichierSansExtension
                Me.chkConserverFichierOrigine.Checked = .chkConserverFichierOrigine

                Me.txtRenommageSansExtension.Text = .txtRenommageSansExtension
                Me.txtRenommageExtension.Text = .txtRenommageExtension

                ' An empty or unrecognised action leaves the move and copy radios at their
                ' designer state.
                Select Case .rbAction
                    Case "Déplacer"
                        Me.rbDeplacer.Checked = True
                    Case "Dupliquer"
                        Me.rbDupliquer.Checked = True
                End Select

                ' Folders are stored joined by "###", so a folder code must not contain that
                ' separator. An empty stored value gives no entry, so moving or copying still
                ' asks for a folder at save.
                For Each dossier As String In .rtbDossiers.Split(New String() {"###"}, StringSplitOptions.RemoveEmptyEntries)
                    Me.rtbDossiers.Items.Add(dossier)
                Next dossier
            Else
                Me.Global_rbActionGlobalesSurFichier.Checked = False
                Me.Global_rbActionParcoursFichier.Checked = True

                Parcours_chkConserverFichierOrigine.Checked = .Parcours_chkConserverFichierOrigine

                Parcours_chkExtension.Checked = .Parcours_chkExtension
                Parcours_chkNomCommence.Checked = .Parcours_chkNomCommence
                Parcours_chkNomContient.Checked = .Parcours_chkNomContient
                Parcours_chkNomTermine.Checked = .Parcours_chkNomTermine

                ' The stored table replaces the empty one and keeps its own columns; if this
                ' returns Nothing, the add handler creates a fresh table later.
                _dtParcoursFichiers = General.DeserializeStringToDatatable(.Parcours_dgv)

                Parcours_txtExtension.Text = .Parcours_txtExtension
                Parcours_txtNomCommence.Text = .Parcours_txtNomCommence
                Parcours_txtNomContient.Text = .Parcours_txtNomContient
                Parcours_txtNomTermine.Text = .Parcours_txtNomTermine

                ' Rebinds the grid so the loaded action rows appear.
                Parcours_RefreshGrille()
            End If
        End With
    End Sub

#End Region

#Region "Boutons de la barre du bas"
    ''' <summary>
    ''' Closes without touching Tag, so the caller receives no new result.
    ''' </summary>
    Private Sub sbQuitter_Click(sender As Object, e As EventArgs) Handles sbQuitter.Click
        If MessageBox.Show("Quitter sans enregistrer ?", "Quitter sans enregistrer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape asks the same confirmation as the Quitter button.
    ''' </summary>
    Private Sub FormAjoutPerso_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If MessageBox.Show("Quitter sans enregistrer ?", "Quitter sans enregistrer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
        End If
    End Sub

#End Region

#Region "Choix des actions"
    ''' <summary>
    ''' The rename text is editable only while its box is ticked; the text is kept when unticked and
    ''' is still saved.
    ''' </summary>
    Private Sub chkRenommerFichierSansExtension_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenommerFichierSansExtension.CheckedChanged
        Me.txtRenommageSansExtension.Enabled = Me.chkRenommerFichierSansExtension.Checked
    End Sub

    Private Sub chkRenommerExtension_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenommerExtension.CheckedChanged
        Me.txtRenommageExtension.Enabled = Me.chkRenommerExtension.Checked
    End Sub


    ''' <summary>
    ''' Disabling does not clear rtbDossiers, so folders added earlier are still joined into the
    ''' result and checked for existence at save.
    ''' </summary>
    Private Sub rbPasDeDeplacementCopie_CheckedChanged(sender As Object, e As EventArgs) Handles rbPasDeDeplacementCopie.CheckedChanged
        Me.sbAjouter.Enabled = Not Me.rbPasDeDeplacementCopie.Checked
        Me.sbSupprimer.Enabled = Not Me.rbPasDeDeplacementCopie.Checked
        Me.rtbDossiers.Enabled = Not Me.rbPasDeDeplacementCopie.Checked
    End Sub

#End Region

#Region "Manipulations des dossiers"
    ''' <summary>
    ''' Only the mode chosen by the radio buttons is validated and saved; the other tab's values are
    ''' ignored.
    ''' </summary>
    Private Sub sbEnregistrer_Click(sender As Object, e As EventArgs) Handles sbEnregistrer.Click
        If Global_rbActionGlobalesSurFichier.Checked Then
            Enregistrer_ActionsGlobales()
        Else
            Enregistrer_ParcoursFichier()
        End If
    End Sub

    ''' <summary>
    ''' FormAjoutDossier returns the chosen folder code through its Tag; an empty result means
    ''' nothing was chosen and the list is left unchanged.
    ''' </summary>
    Private Sub sbAjouter_Click(sender As Object, e As EventArgs) Handles sbAjouter.Click
        Dim codeChargement As String
        Dim dejaExistant As Boolean

        Using formSelectDossier As New FormAjoutDossier
            formSelectDossier.ShowDialog()
            codeChargement = General.TransformeCStr(formSelectDossier.Tag, False, True)
            If Not String.IsNullOrEmpty(codeChargement) Then
                'Il faut vérifier que le code chargement n'est pas déjà présent
                dejaExistant = False
                For Each code As String In Me.rtbDossiers.Items
                    ' Duplicates are rejected ignoring case, so "C:\Data" and "c:\data" count as
                    ' the same entry.
                    If code.Equals(codeChargement, StringComparison.InvariantCultureIgnoreCase) Then
                        dejaExistant = True
                        Exit For
                    End If
                Next code
                If Not dejaExistant Then
                    Me.rtbDossiers.Items.Add(codeChargement)
                End If

            End If
        End Using
    End Sub

    Private Sub sbSupprimer_Click(sender As Object, e As EventArgs) Handles sbSupprimer.Click
        Dim selectedItems As ListBox.SelectedObjectCollection = Me.rtbDossiers.SelectedItems
        ' Walks the list from the end so RemoveAt does not shift indexes still to be visited; each
        ' item is matched by value against the current selection.
        For i As Integer = Me.rtbDossiers.Items.Count - 1 To 0 Step -1
            Dim dossier As String = Me.rtbDossiers.Items(i)
            If selectedItems.Contains(dossier) Then
                Me.rtbDossiers.Items.RemoveAt(i)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Both branches empty txtCondition; the box is only editable when the chosen condition is not
    ''' the account-list one.
    ''' </summary>
    Private Sub cboCondition_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCondition.SelectedIndexChanged
        If Me.cboCondition.Text.Equals("Le numéro de compte est dans la liste") Then
            Me.txtCondition.Enabled = False
            Me.txtCondition.Text = ""
        Else
            Me.txtCondition.Enabled = True
            Me.txtCondition.Text = ""
        End If
    End Sub

#End Region


#Region "Selection des onglets"

    ''' <summary>
    ''' The tab headers are hidden in Load, so this handler is how pages switch: index 0 holds the
    ''' global actions, index 1 the scan.
    ''' </summary>
    Private Sub Global_rbActionGlobalesSurFichier_CheckedChanged(sender As Object, e As EventArgs) Handles Global_rbActionGlobalesSurFichier.CheckedChanged
        If Global_rbActionGlobalesSurFichier.Checked Then
            TabControl1.SelectTab(0)
        Else
            TabControl1.SelectTab(1)
        End If
    End Sub

    ''' <summary>
    ''' Only the page's direct controls are set; nested controls follow their container's Enabled
    ''' state in Windows Forms.
    ''' </summary>
    Public Sub EnableDisableTab(ByVal page As TabPage, ByVal enable As Boolean)
        For Each ctl As Control In page.Controls
            ctl.Enabled = enable
        Next
    End Sub

#End Region

#Region "Parcours fichier"

    ''' <summary>
    ''' Syncs the scan text boxes with their checkboxes, including values set by the loading
    ''' constructor, before the tab strip is hidden.
    ''' </summary>
    Private Sub FormAjoutPerso_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Parcours_GererCoches()

        Me.TabControl1.Appearance = TabAppearance.FlatButtons
        ' Flat buttons of height 1 with fixed sizing leave the tab headers practically invisible,
        ' so the radio buttons become the only switch.
        Me.TabControl1.ItemSize = New Size(0, 1)
        Me.TabControl1.SizeMode = TabSizeMode.Fixed

        'on passe autogeneratecolumns à false
        Parcours_dgv.AutoGenerateColumns = False

        'On cache la colonne raw data
        Parcours_dgv.Columns("RawData").Visible = False
    End Sub

    ''' <summary>
    ''' Each criterion text box is editable only while its checkbox is ticked; called from Load and
    ''' from every criterion checkbox.
    ''' </summary>
    Private Sub Parcours_GererCoches()
        Parcours_txtExtension.Enabled = Parcours_chkExtension.Checked
        Parcours_txtNomCommence.Enabled = Parcours_chkNomCommence.Checked
        Parcours_txtNomContient.Enabled = Parcours_chkNomContient.Checked
        Parcours_txtNomTermine.Enabled = Parcours_chkNomTermine.Checked

        If Global_rbActionGlobalesSurFichier.Checked Then

        End If
    End Sub

    Private Sub Parcours_chkNomCommence_CheckedChanged(sender As Object, e As EventArgs) Handles Parcours_chkNomCommence.CheckedChanged
        Parcours_GererCoches()
    End Sub

    Private Sub Parcours_chkNomTermine_CheckedChanged(sender As Object, e As EventArgs) Handles Parcours_chkNomTermine.CheckedChanged
        Parcours_GererCoches()
    End Sub

    Private Sub Parcours_chkNomContient_CheckedChanged(sender As Object, e As EventArgs) Handles Parcours_chkNomContient.CheckedChanged
        Parcours_GererCoches()
    End Sub

    Private Sub Parcours_chkExtension_CheckedChanged(sender As Object, e As EventArgs) Handles Parcours_chkExtension.CheckedChanged
        Parcours_GererCoches()
    End Sub

    ''' <summary>
    ''' FormParcoursFichier leaves Tag as Nothing when cancelled, so only a confirmed dialog adds a
    ''' row.
    ''' </summary>
    Private Sub Parcours_sbAjouter_Click(sender As Object, e As EventArgs) Handles Parcours_sbAjouter.Click
        Using frmParcoursFichier As New FormParcoursFichier()
            frmParcoursFichier.ShowDialog()
            If frmParcoursFichier.Tag IsNot Nothing Then

                Dim elements As FormParcoursFichier.ElementsFormParcoursFichier = DirectCast(frmParcoursFichier.Tag, FormParcoursFichier.ElementsFormParcoursFichier)

                ' The table can be Nothing after loading content, so it is rebuilt here.
                If _dtParcoursFichiers Is Nothing Then
                    _dtParcoursFichiers = New DataTable()
                End If

                ' Columns are added only to a table that has none, so a deserialised table keeps
                ' its own; this order is what Modifier and ToString index by.
                If _dtParcoursFichiers.Columns.Count = 0 Then
                    _dtParcoursFichiers.Columns.Add("RawData", GetType(String))
                    _dtParcoursFichiers.Columns.Add("ListeDesComptes", GetType(String))
                    _dtParcoursFichiers.Columns.Add("DossierDestination", GetType(String))
                    _dtParcoursFichiers.Columns.Add("CheminDestination", GetType(String))
                    _dtParcoursFichiers.Columns.Add("ExtensionDestination", GetType(String))
                    _dtParcoursFichiers.Columns.Add("TypeAction", GetType(String))
                End If

                Dim row As DataRow = _dtParcoursFichiers.NewRow()

                ' The full dialog result is kept as XML in the hidden RawData column so Modifier
                ' can reopen it prefilled; the other columns are display text only.
                row("RawData") = General.SerializeObjectToXML(elements, GetType(FormParcoursFichier.ElementsFormParcoursFichier))
                row("ListeDesComptes") = elements.cboListeComptes
                If elements.chkDossierDestination Then
                    row("DossierDestination") = elements.txtDossierDestination
                Else
                    ' ToString recognises the "Inchangé" and "Inchangée" placeholders by their
                    ' exact text, so the folder, name and extension placeholders keep that wording.
                    row("DossierDestination") = "Inchangé"
                End If
                If elements.chkNomFichierDestination Then
                    row("CheminDestination") = elements.txtNomFichierDestination
                Else
                    row("CheminDestination") = "Inchangé"
                End If
                If elements.chkExtensionDestination Then
                    row("ExtensionDestination") = elements.txtExtensionDestination
                Else
                    row("ExtensionDestination") = "Inchangée"
                End If
                ' TypeAction reads as overwrite when rbEcraserFichierExistant is set, otherwise as
                ' append.
                row("TypeAction") = If(elements.rbEcraserFichierExistant, "Ecraser le fichier existant", "Ecrire à la suite du fichier")
                _dtParcoursFichiers.Rows.Add(row)

                Parcours_RefreshGrille()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from _dtParcoursFichiers. Sorting is turned off on every column so grid
    ''' row indexes keep matching table row indexes, which Modifier and Supprimer rely on. Any
    ''' exception is caught and dropped, leaving the grid as far as it got.
    ''' </summary>
    Private Sub Parcours_RefreshGrille()
        Try
            ' Unbound first: Mono clears a bound grid here and ignores a rebind to the same table.
            Parcours_dgv.DataSource = Nothing
            Parcours_dgv.Rows.Clear()
            Parcours_dgv.DataSource = _dtParcoursFichiers
            For Each col As DataGridViewColumn In Parcours_dgv.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Enregistrement des configurations"
    ''' <summary>
    ''' Checks the rules in order and stops at the first that fails, leaving the form open; the
    ''' result is built only when all pass. Example: with only "Conserver le fichier d'origine"
    ''' ticked and no move or copy, the first action test fails to match because Conserver is
    ''' ticked, and the next test shows its message.
    ''' </summary>
    Private Sub Enregistrer_ActionsGlobales()
        If String.IsNullOrEmpty(cboCondition.Text) OrElse String.IsNullOrEmpty(txtCondition.Text) Then
            MessageBox.Show("Veuillez renseigner une condition", "Condition nécessaire", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not chkConserverFichierOrigine.Checked AndAlso Not chkDecouper.Checked AndAlso Not chkRenommerExtension.Checked AndAlso Not chkRenommerFichierSansExtension.Checked AndAlso rbPasDeDeplacementCopie.Checked Then
            MessageBox.Show("Veuillez renseigner au moins une action", "Action nécessaire", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf chkConserverFichierOrigine.Checked AndAlso Not chkDecouper.Checked AndAlso Not chkRenommerExtension.Checked AndAlso Not chkRenommerFichierSansExtension.Checked AndAlso rbPasDeDeplacementCopie.Checked Then
            MessageBox.Show("Veuillez renseigner au moins une action (""Conserver le fichier d'origine"" complète une action)", "Action nécessaire", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf chkRenommerExtension.Checked AndAlso String.IsNullOrEmpty(txtRenommageExtension.Text) Then
            MessageBox.Show("Veuillez renseigner comment renommer l'extension", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf chkRenommerFichierSansExtension.Checked AndAlso String.IsNullOrEmpty(txtRenommageSansExtension.Text) Then
            MessageBox.Show("Veuillez renseigner comment renommer le fichier sans l'extension", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not rbPasDeDeplacementCopie.Checked AndAlso rtbDossiers.Items.Count = 0 Then
            MessageBox.Show("Veuillez renseigner au moins un dossier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Every non-empty folder must exist on disk at save time; the first missing one aborts
            ' the save with the form still open.
            For Each dossier As String In Me.rtbDossiers.Items
                If Not String.IsNullOrEmpty(dossier) AndAlso Not IO.Directory.Exists(dossier) Then
                    MessageBox.Show("Le dossier '" & dossier & "' n'existe pas ou n'est pas accessible", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next dossier

            Dim elements As New ElementsFormAjoutPerso()
            With elements
                .Global_rbActionParcoursFichier = False
                .Global_rbActionGlobalesSurFichier = True
                .chkDecoupage = chkDecouper.Checked
                ' The split type is CODA only when splitting is on and the CODA radio is chosen;
                ' in every other case Extraits is stored.
                .Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.Extraits
                If chkDecouper.Checked AndAlso rbDecoupageFichierCODA.Checked Then
                    .Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.CODA
                End If
                .cboCondition = cboCondition.Text
                .chkRenommerExtension = chkRenommerExtension.Checked
                .chkRenommerFichierSansExtension = chkRenommerFichierSansExtension.Checked
                ' An empty action means neither move nor copy, and ToString then lists no
                ' destination.
                .rbAction = ""
                If rbDeplacer.Checked Then
                    .rbAction = "Déplacer"
                ElseIf rbDupliquer.Checked Then
                    .rbAction = "Dupliquer"
                End If

                ' Folders are joined with "###" and no trailing separator: folders A and B give
                ' "A###B", and an empty list gives an empty string.
                Dim str As String = String.Empty
                Dim sSeparator As String = ""
                For Each dossier As String In rtbDossiers.Items
                    str &= sSeparator & dossier
                    sSeparator = "###"
                Next dossier
                .rtbDossiers = str

                .txtCondition = txtCondition.Text
                .txtRenommageExtension = txtRenommageExtension.Text
                .txtRenommageSansExtension = txtRenommageSansExtension.Text
                .chkConserverFichierOrigine = chkConserverFichierOrigine.Checked
            End With

            ' Tag carries the result to the caller and is set just before closing.
            Me.Tag = elements
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same first-failure validation for the scan mode: at least one file criterion, text for each
    ''' ticked criterion with focus sent to the empty box, and at least one action row.
    ''' </summary>
    Private Sub Enregistrer_ParcoursFichier()
        If Not Parcours_chkExtension.Checked AndAlso Not Parcours_chkNomCommence.Checked AndAlso Not Parcours_chkNomContient.Checked AndAlso Not Parcours_chkNomTermine.Checked Then
            MessageBox.Show("Veuillez renseigner au moins un critère de détection du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Parcours_chkNomCommence.Checked AndAlso String.IsNullOrEmpty(Parcours_txtNomCommence.Text) Then
            MessageBox.Show("Veuillez renseigner le début du nom du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Parcours_txtNomCommence.Focus()
        ElseIf Parcours_chkNomTermine.Checked AndAlso String.IsNullOrEmpty(Parcours_txtNomTermine.Text) Then
            MessageBox.Show("Veuillez renseigner la fin du nom du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Parcours_txtNomTermine.Focus()
        ElseIf Parcours_chkNomContient.Checked AndAlso String.IsNullOrEmpty(Parcours_txtNomContient.Text) Then
            MessageBox.Show("Veuillez indiquer quelle valeur contient le nom du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Parcours_txtNomContient.Focus()
        ElseIf Parcours_chkExtension.Checked AndAlso String.IsNullOrEmpty(Parcours_txtExtension.Text) Then
            MessageBox.Show("Veuillez renseigner l'extension du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Parcours_txtExtension.Focus()
        ElseIf _dtParcoursFichiers Is Nothing OrElse _dtParcoursFichiers.Rows.Count = 0 Then
            MessageBox.Show("Veuillez renseigner au moins une action lors du parcours du fichier", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Dim elements As New ElementsFormAjoutPerso()
            With elements
                .Global_rbActionParcoursFichier = True
                .Global_rbActionGlobalesSurFichier = False

                .Parcours_chkConserverFichierOrigine = Parcours_chkConserverFichierOrigine.Checked

                .Parcours_chkExtension = Parcours_chkExtension.Checked
                .Parcours_chkNomCommence = Parcours_chkNomCommence.Checked
                .Parcours_chkNomContient = Parcours_chkNomContient.Checked
                .Parcours_chkNomTermine = Parcours_chkNomTermine.Checked

                .Parcours_txtExtension = Parcours_txtExtension.Text
                .Parcours_txtNomCommence = Parcours_txtNomCommence.Text
                .Parcours_txtNomContient = Parcours_txtNomContient.Text
                .Parcours_txtNomTermine = Parcours_txtNomTermine.Text

                .Parcours_chkConserverFichierOrigine = Parcours_chkConserverFichierOrigine.Checked

                ' The action table travels as a single string inside the XML; ToString and the
                ' loading constructor turn it back into a DataTable.
                .Parcours_dgv = General.SerializeDataTableToString(_dtParcoursFichiers)

            End With

            ' If this serialisation raises an error it is only logged, and the result is still
            ' returned through Tag.
            Try
                'Test
                General.SerializeObjectToXML(elements, GetType(ElementsFormAjoutPerso))
            Catch ex As Exception
                General.AddLog("Enregistrer_ParcoursFichier > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
            End Try

            Me.Tag = elements
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Edits the selected action row. The row index of the first selected cell locates the row in
    ''' the bound table, which matches because sorting is disabled. With no selection,
    ''' SelectedCells(0) throws and the error is logged rather than shown.
    ''' </summary>
    Private Sub Parcours_sbModifier_Click(sender As Object, e As EventArgs) Handles Parcours_sbModifier.Click
        Try
            Dim index As Integer = Parcours_dgv.SelectedCells(0).RowIndex
            Dim row As DataRow = DirectCast(Parcours_dgv.DataSource, DataTable).Rows(index)

            ' Column 0 is RawData, the XML of the earlier dialog result, so the dialog opens with
            ' the row's previous values.
            Using frmParcoursFichier As New FormParcoursFichier(General.TransformeCStr(row.Item(0), False, True))
                frmParcoursFichier.ShowDialog()
                If frmParcoursFichier.Tag IsNot Nothing Then

                    Dim elements As FormParcoursFichier.ElementsFormParcoursFichier = DirectCast(frmParcoursFichier.Tag, FormParcoursFichier.ElementsFormParcoursFichier)

                    If _dtParcoursFichiers Is Nothing Then
                        _dtParcoursFichiers = New DataTable()
                    End If

                    If _dtParcoursFichiers.Columns.Count = 0 Then
                        _dtParcoursFichiers.Columns.Add("RawData", GetType(String))
                        _dtParcoursFichiers.Columns.Add("ListeDesComptes", GetType(String))
                        _dtParcoursFichiers.Columns.Add("DossierDestination", GetType(String))
                        _dtParcoursFichiers.Columns.Add("CheminDestination", GetType(String))
                        _dtParcoursFichiers.Columns.Add("ExtensionDestination", GetType(String))
                        _dtParcoursFichiers.Columns.Add("TypeAction", GetType(String))
                    End If

                    ' The row is updated in place at the same index, so the action keeps its
                    ' position in the list.
                    Dim rowModifiee As DataRow = _dtParcoursFichiers.Rows(index)

                    rowModifiee("RawData") = General.SerializeObjectToXML(elements, GetType(FormParcoursFichier.ElementsFormParcoursFichier))
                    rowModifiee("ListeDesComptes") = elements.cboListeComptes
                    If elements.chkDossierDestination Then
                        rowModifiee("DossierDestination") = elements.txtDossierDestination
                    Else
                        rowModifiee("DossierDestination") = "Inchangé"
                    End If
                    If elements.chkNomFichierDestination Then
                        rowModifiee("CheminDestination") = elements.txtNomFichierDestination
                    Else
                        rowModifiee("CheminDestination") = "Inchangé"
                    End If
                    If elements.chkExtensionDestination Then
                        rowModifiee("ExtensionDestination") = elements.txtExtensionDestination
                    Else
                        rowModifiee("ExtensionDestination") = "Inchangée"
                    End If
                    rowModifiee("TypeAction") = If(elements.rbEcraserFichierExistant, "Ecraser le fichier existant", "Ecrire à la suite du fichier")
                    ' After the row is updated, the save handler runs. If every scan rule passes
                    ' it sets Tag and closes this form; otherwise it shows the first failing
                    ' message and the form stays open.
                    sbEnregistrer_Click(Nothing, Nothing)
                    Parcours_RefreshGrille()
                End If

            End Using

        Catch ex As Exception
            General.AddLog("Parcours_sbModifier_Click > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Double-click and the Return key both open the edit dialog for the selected row.
    ''' </summary>
    Private Sub Parcours_dgv_DoubleClick(sender As Object, e As EventArgs) Handles Parcours_dgv.DoubleClick
        Parcours_sbModifier_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Needs a selected cell on a data row, since a RowIndex below zero is a header. The
    ''' confirmation defaults to No, so pressing Enter does not delete.
    ''' </summary>
    Private Sub Parcours_sbSupprimer_Click(sender As Object, e As EventArgs) Handles Parcours_sbSupprimer.Click
        If Parcours_dgv.SelectedCells.Count = 0 Then
            Return
        End If
        If Parcours_dgv.SelectedCells(0).RowIndex < 0 Then
            Return
        End If
        If MessageBox.Show("Souhaitez-vous supprimer la ligne sélectionnée ?", "Supprimer la ligne sélectionnée", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        Dim index As Integer = Parcours_dgv.SelectedCells(0).RowIndex
        ' Removal goes through the bound table, which is _dtParcoursFichiers after a refresh, then
        ' the grid is rebuilt.
        DirectCast(Parcours_dgv.DataSource, DataTable).Rows.RemoveAt(index)
        Parcours_RefreshGrille()
    End Sub

    Private Sub Parcours_dgv_KeyDown(sender As Object, e As KeyEventArgs) Handles Parcours_dgv.KeyDown
        If e.KeyCode = Keys.Delete Then
            Parcours_sbSupprimer_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Return Then
            Parcours_sbModifier_Click(Nothing, Nothing)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The split-type choice is visible only while splitting is ticked; its radios keep their state
    ''' while hidden.
    ''' </summary>
    Private Sub chkDecouper_CheckedChanged(sender As Object, e As EventArgs) Handles chkDecouper.CheckedChanged
        pnlTypeDecoupage.Visible = chkDecouper.Checked
    End Sub


    ''' <summary>
    ''' Holds the state of the form's controls, passed back through Tag and stored as XML. The two
    ''' Global_ flags record the mode, and only the properties of that mode are filled on save.
    ''' Property names mirror the controls, and the loading constructor copies them back one to one.
    ''' </summary>
    Public Class ElementsFormAjoutPerso
        Public Property Global_rbActionGlobalesSurFichier As Boolean
        Public Property Global_rbActionParcoursFichier As Boolean

        ' Global
        Public Property chkDecoupage As Boolean
        Public Property cboCondition As String
        Public Property txtCondition As String
        Public Property chkRenommerFichierSansExtension As Boolean
        Public Property txtRenommageSansExtension As String
        Public Property chkRenommerExtension As Boolean
        Public Property txtRenommageExtension As String
        Public Property rbAction As String
        Public Property rtbDossiers As String
        Public Property chkConserverFichierOrigine As Boolean
        Public Property cboListeComptes As String


        ' Parcours
        Public Property Parcours_chkConserverFichierOrigine As Boolean
        Public Property Parcours_chkExtension As Boolean
        Public Property Parcours_chkNomCommence As Boolean
        Public Property Parcours_chkNomContient As Boolean
        Public Property Parcours_chkNomTermine As Boolean
        ''' <summary>
        ''' Action table stored as text by General.SerializeDataTableToString.
        ''' </summary>
        Public Property Parcours_dgv As String
        Public Property Parcours_txtExtension As String
        Public Property Parcours_txtNomCommence As String
        Public Property Parcours_txtNomContient As String
        Public Property Parcours_txtNomTermine As String


        ''' <summary>
        ''' Split type with fixed values: Extraits is 0 and CODA is 1.
        ''' </summary>
        Public Enum EnumTypeDecoupage
            Extraits = 0
            CODA = 1
        End Enum

        ''' <summary>
        ''' New instances default to Extraits.
        ''' </summary>
        Public Property Globales_TypeFichierADecouper As EnumTypeDecoupage = EnumTypeDecoupage.Extraits

        ''' <summary>
        ''' Builds a French description of the rule. If neither mode flag is set, or on any
        ''' exception (which is logged), it falls back to the base ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Try
                If Global_rbActionGlobalesSurFichier = False AndAlso Global_rbActionParcoursFichier = False Then
                    Return MyBase.ToString()
                End If

                If Global_rbActionGlobalesSurFichier Then
                    Dim str As String = String.Empty
                    Dim sSeparator As String

                    ' A global rule lacking either condition part is not described.
                    If String.IsNullOrEmpty(Me.cboCondition) OrElse String.IsNullOrEmpty(Me.txtCondition) Then
                        Return MyBase.ToString()
                    End If

                    str = String.Empty
                    If Not String.IsNullOrEmpty(Me.txtCondition) Then
                        str &= "Si " & Me.cboCondition & " '" & Me.txtCondition & "', alors : "
                    Else
                        str &= "Si " & Me.cboCondition & " appartient à la liste des comptes '" & Me.cboListeComptes & "', alors : "
                    End If

                    ' sSeparator stays empty until the first action is written, so the list has no
                    ' leading comma. Example: condition X with value Y, a CODA split and a move to
                    ' "A###B" give "Si X 'Y', alors : Découpage du fichier (Type = CODA),
                    ' Déplacement vers A, B".
                    sSeparator = ""
                    If chkDecoupage Then
                        Dim valueDecoupe As String = "Extraits"
                        If Me.Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.CODA Then
                            valueDecoupe = "CODA"
                        End If
                        str &= sSeparator & $"Découpage du fichier (Type = {valueDecoupe})"
                        sSeparator = ", "
                    End If

                    If Me.chkRenommerFichierSansExtension Then
                        str &= sSeparator & "Renommage du fichier sans l'extension en '" & Me.txtRenommageSansExtension & "'"
                        sSeparator = ", "
                    End If

                    If Me.chkRenommerExtension Then
                        str &= sSeparator & "Renommage de l'extension en '" & Me.txtRenommageExtension & "'"
                        sSeparator = ", "
                    End If

                    If Me.chkConserverFichierOrigine Then
                        str &= sSeparator & "Conservation du fichier d'origine"
                        sSeparator = ", "
                    End If

                    If Me.rbAction = "Déplacer" Then
                        ' The stored "###" joins are shown as commas.
                        str &= sSeparator & "Déplacement vers " & Me.rtbDossiers.Replace("###", ", ")
                        sSeparator = ", "
                    End If

                    If Me.rbAction = "Dupliquer" Then
                        str &= sSeparator & "Duplication vers " & Me.rtbDossiers.Replace("###", ", ")
                        sSeparator = ", "
                    End If

                    Return str
                ElseIf Global_rbActionParcoursFichier Then
                    ' Criteria come first, joined by ", ", followed by the actions read from the
                    ' stored table.
                    Dim sSeparator As String = ""

                    Dim str As String = String.Empty

                    If Me.Parcours_chkNomCommence Then
                        str &= sSeparator & "Si le nom du fichier commence par '" & Me.Parcours_txtNomCommence & "'"
                        sSeparator = ", "
                    End If

                    If Me.Parcours_chkNomContient Then
                        str &= sSeparator & "Si le nom du fichier contient '" & Me.Parcours_txtNomContient & "'"
                        sSeparator = ", "
                    End If

                    If Me.Parcours_chkNomTermine Then
                        str &= sSeparator & "Si le nom du fichier termine par '" & Me.Parcours_txtNomTermine & "'"
                        sSeparator = ", "
                    End If

                    If Me.Parcours_chkExtension Then
                        str &= sSeparator & "Si l'extension du fichier est '" & Me.Parcours_txtExtension & "'"
                        sSeparator = ", "
                    End If

                    Dim showAction As Boolean = False
                    If Me.Parcours_dgv IsNot Nothing Then
                        ' A Nothing result is replaced by an empty table, so the loop below always
                        ' has a table to read.
                        Dim dt As DataTable = If(General.DeserializeStringToDatatable(Me.Parcours_dgv), New DataTable)
                        Dim iAction As Int32 = 0
                        ' With two or more rows, each action gets a numbered header block; with
                        ' one row it follows the criteria after a comma. Example: the criterion
                        ' "commence par REL" and one row give "Si le nom du fichier commence par
                        ' 'REL', pour la liste des comptes ...".
                        showAction = dt IsNot Nothing AndAlso dt.Rows.Count > 1

                        For Each row As DataRow In dt.Rows
                            iAction += 1
                            If showAction Then
                                str &= Environment.NewLine & "--------- [ACTION " & iAction & "] --------- " & Environment.NewLine
                            Else
                                str &= sSeparator
                            End If

                            ' Columns are read by position: 1 is the account list, 2 the folder, 3
                            ' the name and 4 the extension; the TypeAction column is not
                            ' described.
                            Dim listeComptes As String = General.TransformeCStr(row(1), False, True)
                            Dim dossierDest As String = General.TransformeCStr(row(2), False, True)
                            Dim nomFichierDestination As String = General.TransformeCStr(row(3), False, True)
                            Dim extensionFichierDestination As String = General.TransformeCStr(row(4), False, True)

                            str &= "pour la liste des comptes '" & listeComptes & "'"
                            ' General.GetListeCompteFromNomListe expands the list name into its
                            ' accounts, which are joined with commas inside brackets.
                            Dim liste As String = String.Join(",", General.GetListeCompteFromNomListe(listeComptes).ToArray())
                            str &= " (" & liste & ")"
                            sSeparator = ", "

                            ' An empty value or the "Inchangé" placeholder means the file stays in
                            ' its starting folder.
                            If Not String.IsNullOrEmpty(dossierDest) AndAlso Not dossierDest = "Inchangé" Then
                                str &= sSeparator & "écrire dans le dossier '" & dossierDest & "'"
                            Else
                                str &= sSeparator & "écrire dans le dossier de départ"
                            End If

                            If Not String.IsNullOrEmpty(nomFichierDestination) AndAlso Not nomFichierDestination = "Inchangé" Then
                                str &= sSeparator & "modifier le nom du fichier en '" & nomFichierDestination & "'"
                            Else
                                str &= sSeparator & "ne pas modifier le nom du fichier"
                            End If

                            ' The extension is mentioned only when it changes; an unchanged
                            ' extension adds nothing.
                            If Not String.IsNullOrEmpty(extensionFichierDestination) AndAlso Not extensionFichierDestination = "Inchangée" Then
                                str &= sSeparator & "modifier l'extension du fichier en '" & extensionFichierDestination & "'"
                            End If
                        Next
                    End If

                    ' With several actions, keeping the original gets its own block after a
                    ' separator line; with zero or one action it is appended after a comma.
                    If showAction AndAlso Me.Parcours_chkConserverFichierOrigine Then
                        str &= Environment.NewLine & "------------------------------" & Environment.NewLine & "Conserver le fichier d'origine"
                    ElseIf Me.Parcours_chkConserverFichierOrigine Then
                        str &= sSeparator & "conserver le fichier d'origine"
                    End If

                    Return str
                End If
            Catch ex As Exception
                General.AddLog("ElementsFormAjoutPerso > ToString > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
            End Try

            ' Reached only after an exception has been logged, because every other path returns
            ' earlier.
            Return MyBase.ToString()
        End Function

    End Class

End Class
