' Keeps the processing settings in a FileIni store and either edits them in this window or, when a
' command-line argument is given, closes the window and passes that argument to
' ExecuterActionsModeService. Most keys are control names, and each value is the control's text or
' checked state. Three tables hold the list data: custom actions stored as XML text per row,
' account lists bound to ListeCompte_dgv, and cut/duplicate folders bound to dataGridViewFolder.
' Folder lists are joined with General.separatorFolders, then stored as Base64 of UTF-8 text.
' ChargerForm must run before Enregistrer, and the shared _isFormLoading flag keeps several
' CheckedChanged handlers quiet until loading has finished.
Imports System.IO
Imports System.Text
Imports ScriptPostTeletran.General
Public Class Form1

    ''' <summary>
    ''' One column, InfoPerso, where each row holds an XML-serialized
    ''' FormAjoutPerso.ElementsFormAjoutPerso. Row order is the priority order: table row k is shown
    ''' as priority k+1 in Perso_dgv, and the modify, delete and priority buttons use grid row
    ''' indexes directly as table indexes.
    ''' </summary>
    Private dtActionsPersonnalisees As New DataTable
    ''' <summary>
    ''' Columns Nom and Liste, bound to ListeCompte_dgv. Enregistrer does not write this table; the
    ''' add, modify and delete handlers persist it through SauvegarderListeCompte, and
    ''' ChargerForm_ListeCompte reads it back from the key "dtListeCompte".
    ''' </summary>
    Private dtListeCompte As New DataTable
    ''' <summary>
    ''' Stays Nothing until ChargerForm builds it, so Enregistrer, which loops over its rows,
    ''' depends on the form having been loaded first. Column order matters: Item(0) is Name, Item(1)
    ''' is Path, and only Name is saved.
    ''' </summary>
    Private tableFoldersDecoupageDuplication As DataTable
    ''' <summary>
    ''' Starts True and is set False at the end of ChargerForm. While it is True, the divers_*
    ''' CheckedChanged handlers return at once and ModeSimple_chkModeSimple skips its write. In
    ''' service mode ChargerForm never runs, so the flag stays True. Being Shared, it is common to
    ''' every Form1 instance.
    ''' </summary>
    Private Shared _isFormLoading As Boolean = True

    ''' <summary>
    ''' Saves everything first, then rebuilds both grids from their tables. The account-list add
    ''' handler calls this method directly to get the same save-and-refresh.
    ''' </summary>
    Private Sub sbEnregistrer_Click(sender As Object, e As EventArgs) Handles sbEnregistrer.Click
        Enregistrer()

        ' Rafraichissement des grilles
        RefreshGrilleListeCompte()
        RefreshGrillePerso()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Public Shared Sub Main(args As String())
    End Sub

    ''' <summary>
    ''' GetCommandLineArgs puts the executable path at index 0. For example, launching with one file
    ''' path gives Length 2, so args(1) is that path; with no argument Length is 1 and the editor
    ''' loads. Any argument after args(1) is ignored.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' In service mode Close is called before ExecuterActionsModeService, but the service call
        ' still runs inside this handler after Close returns.
        Dim args = System.Environment.GetCommandLineArgs()
        If args.Length <= 1 Then
            ' Exécuter le chargement du Form si aucune arg passé en argument
            ChargerForm()
        Else
            ' Arrêter le chargement du Form si des args sont passés
            Me.Close()

            ' Exécuter le service
            ExecuterActionsModeService(args(1))
        End If
    End Sub
    ''' <summary>
    ''' Writes each setting in turn and catches every exception, including its own validation
    ''' errors, in a single message box. Keys written before a failing check stay written. For
    ''' example, if moving is checked with no folder, the folder lists and actions are already saved
    ''' but no divers_* key is written and lblResult stays hidden.
    ''' </summary>
    Private Sub Enregistrer()

        Try
            Dim fichier As New FileIni

            fichier.Write(Decoup_chkDecouperLesFichiers.Name, Decoup_chkDecouperLesFichiers.Checked.ToString)
            fichier.Write(Decoup_chkModifierExtensionFichiersDecoupes.Name, Decoup_chkModifierExtensionFichiersDecoupes.Checked.ToString)
            fichier.Write(Decoup_ConserverFichierOrigine.Name, Decoup_ConserverFichierOrigine.Checked.ToString)
            fichier.Write(Decoup_txtExtension.Name, Decoup_txtExtension.Text)
            ' The duplication keys take their values from the cutting controls, so the stored
            ' duplication extension and flag always mirror the cutting ones.
            fichier.Write("Dupli_txtExtension", Decoup_txtExtension.Text)
            fichier.Write("Dupli_chkModifierExtension", Decoup_chkModifierExtensionFichiersDecoupes.Checked.ToString)

            ' Exécuter un script
            fichier.Write(ModeSimple_chkExecuterScript.Name, ModeSimple_chkExecuterScript.Checked)
            fichier.Write(ModeSimple_txtCheminCompletScript.Name, ModeSimple_txtCheminCompletScript.Text)

            ' Dossiers de destination
            Dim lstFoldersUnique = New List(Of String)

            ' Deduplicates on the Name column and keeps first-seen order: rows "C:\a", "C:\b",
            ' "C:\a" give "C:\a|C:\b" with the separator. List.Contains compares strings
            ' ordinally, so "C:\A" and "C:\a" both stay. This is how duplicates added by
            ' Decoup_btnAddFolder are dropped.
            For Each file As DataRow In tableFoldersDecoupageDuplication.Rows
                Dim value as string = Convert.ToString(file(0))
                If lstFoldersUnique.Contains(value) = False Then

                    lstFoldersUnique.Add(value)
                End If
            Next
            ' With no rows, Join returns an empty string and its Base64 is also empty. ChargerForm
            ' then skips decoding, so an empty list round-trips as no folders.
            Dim strFoldersDecoupeDupl As String = String.Join(General.separatorFolders, lstFoldersUnique.ToArray())
            ' Base64 over UTF-8 bytes keeps the separator, accented characters and line-sensitive
            ' text out of the raw INI value; both loading blocks in ChargerForm reverse this exact
            ' pair of steps.
            Dim strFoldersDecoupeDuplEncodedB64 As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(strFoldersDecoupeDupl))
            fichier.Write("ModeSimple_listBoxFolders", strFoldersDecoupeDuplEncodedB64)

            fichier.Write(Dupli_chkDupliquer.Name, Dupli_chkDupliquer.Checked.ToString)

            ' Enregistrement des actions personnalisées

            Dim dataSerialized As String = String.Empty
            ' DataTable.WriteXml needs a TableName. ChargerForm_TabPersonnalise sets one on the
            ' fresh table, and a table read back by ReadXml takes its name from the XML elements.
            ' The schema is not written, so reading back infers string columns.
            Using stream As MemoryStream = New MemoryStream()
                dtActionsPersonnalisees.WriteXml(stream)
                dataSerialized = Convert.ToBase64String(stream.ToArray)
            End Using

            fichier.Write("dtActionsPersonnalisees", dataSerialized)

            ' Dossiers à scanner
            Dim lstFoldersUniqueScanFolder = New List(Of String)
            ' Entries are copied as they are, without deduplication; ScanFolder_sbAdd_Click
            ' already refuses to add a folder that is present.
            For Each folder As String In ScanFolder_lbListeDossiers.Items
                lstFoldersUniqueScanFolder.Add(folder)
            Next
            Dim strFoldersScanFolder As String = String.Join(General.separatorFolders, lstFoldersUniqueScanFolder.ToArray())
            Dim strFoldersScanFolderEncodedB64 As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(strFoldersScanFolder))
            fichier.Write(ScanFolder_lbListeDossiers.Name, strFoldersScanFolderEncodedB64)
            fichier.Write(ScanFolder_txtSuffixeFichiersDecoupes.Name, ScanFolder_txtSuffixeFichiersDecoupes.Text)
            fichier.Write(ScanFolder_txtExtensionToScan.Name, ScanFolder_txtExtensionToScan.Text)

            ' Divers 
            If divers_cbDeplacerDossier.Checked AndAlso String.IsNullOrEmpty(divers_txtNouveauDossier.Text) Then
                ' The tab and the empty text box are selected before throwing, so when the Catch
                ' below shows the message the user is already on the field to fill in.
                TabControl2.SelectTab(TabPageDivers.Name)
                divers_txtNouveauDossier.Select()
                Throw New Exception("Veuillez indiquer le dossier de déplacement des fichiers")
            End If

            If divers_cbModifierExtension.Checked AndAlso String.IsNullOrEmpty(divers_txtNouvelleExtension.Text) Then
                TabControl2.SelectTab(TabPageDivers.Name)
                divers_txtNouvelleExtension.Select()
                Throw New Exception("Veuillez indiquer la nouvelle extension")
            End If
            ' The three radio buttons are saved as three separate booleans. ChargerForm reads them
            ' back with defaults True, False, False, so a fresh install starts with neither
            ' timestamping nor deletion.
            fichier.Write(divers_rbNePasHorodaterNiSupprimer.Name, divers_rbNePasHorodaterNiSupprimer.Checked.ToString)
            fichier.Write(divers_rbSupprimerFichier.Name, divers_rbSupprimerFichier.Checked.ToString)
            fichier.Write(divers_rbHorodaterFichier.Name, divers_rbHorodaterFichier.Checked.ToString)
            fichier.Write(divers_cbModifierExtension.Name, divers_cbModifierExtension.Checked.ToString)
            fichier.Write(divers_cbDeplacerDossier.Name, divers_cbDeplacerDossier.Checked.ToString)
            fichier.Write(divers_txtNouvelleExtension.Name, divers_txtNouvelleExtension.Text)
            fichier.Write(divers_txtNouveauDossier.Name, divers_txtNouveauDossier.Text)
            ' Only reached when every write and both checks succeeded; it is the visible
            ' confirmation of a save.
            lblResult.Visible = True

            ' Stopping first restarts the 3000 ms count of the designer's Timer1 on each save.
            ' Timer1_Tick then hides lblResult and stops the timer.
            Timer1.Stop()
            Timer1.Start()

        Catch ex As Exception
            ' Reports both write failures and the two validation messages thrown above; nothing is
            ' rethrown, so callers such as the Escape key and the Quit button go on to close the
            ' form anyway.
            MessageBox.Show("Erreur : " + ex.Message, "Erreur lors de l'enregistrement", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every setting back, with a default for each key that was never written. The folder
    ''' table is built and filled before InitializeGridViewFoldersDecoupage binds it. Any error is
    ''' logged and shown, and _isFormLoading is cleared outside the Try, so the handlers become
    ''' active even after a failed load. Because the divers_* handlers are muted here, their
    ''' visibility rules are first applied by RefreshDivers when the tab selection changes.
    ''' </summary>
    Private Sub ChargerForm()

        Try

            ' Rows added here and in Decoup_btnAddFolder_Click fill only Name and Path; NbFiles
            ' and Pattern stay DBNull in the table.
            tableFoldersDecoupageDuplication = New DataTable()

            Dim columns = tableFoldersDecoupageDuplication.Columns
            columns.Add(New DataColumn("Name", GetType(String)))
            columns.Add(New DataColumn("Path", GetType(String)))
            columns.Add(New DataColumn("NbFiles", GetType(Integer)))
            columns.Add(New DataColumn("Pattern", GetType(String)))

            ' Setting ModeSimple_chkModeSimple.Checked from the key "ModeSimple" (default True)
            ' fires its CheckedChanged handler, which shows or hides the panel but does not write
            ' the value back, because _isFormLoading is still True.
            Dim fichier As New FileIni

            ' Mode Simple Actif ?
            Me.ModeSimple_chkModeSimple.Checked = fichier.Read("ModeSimple", True)

            ' Formulaire simple
            Me.Decoup_chkDecouperLesFichiers.Checked = fichier.Read(Decoup_chkDecouperLesFichiers.Name, "False")
            ' The defaults are strings such as "False", and the assignment to a Boolean property
            ' relies on Visual Basic's implicit conversion of the returned value.
            Me.Decoup_chkModifierExtensionFichiersDecoupes.Checked = fichier.Read(Decoup_chkModifierExtensionFichiersDecoupes.Name, "False")
            Me.Decoup_ConserverFichierOrigine.Checked = fichier.Read(Decoup_ConserverFichierOrigine.Name, "False")
            Me.Decoup_txtExtension.Text = fichier.Read(Decoup_txtExtension.Name, "")

            ' Mode Script ?
            Me.ModeSimple_chkExecuterScript.Checked = fichier.Read(ModeSimple_chkExecuterScript.Name, "False")
            Me.ModeSimple_txtCheminCompletScript.Text = fichier.Read(ModeSimple_txtCheminCompletScript.Name, "")

            ' Charger les dossier de découpage

            Dim encodedStrDossE = fichier.Read("ModeSimple_listBoxFolders", "")

            ' A value that is not valid Base64 throws FormatException, which is swallowed here.
            ' strDossE then stays empty, so no folder is loaded and the rest of the form still
            ' loads.
            Dim strDossE As String = String.Empty
            If Not String.IsNullOrEmpty(encodedStrDossE) Then
                Try
                    Dim b As Byte() = Convert.FromBase64String(encodedStrDossE)
                    strDossE = Encoding.UTF8.GetString(b)
                Catch ex As Exception

                End Try
            End If
            If Not String.IsNullOrEmpty(strDossE) Then

                ' Each piece becomes one table row with the same text as Name and Path. It is also
                ' appended to GlobalSettings.folders with a count of 0 and the pattern "*.*".
                ' Folders added later through Decoup_btnAddFolder_Click go only into the table.
                Dim elementsDossier As String() = strDossE.Split((General.separatorFolders))
                For Each elementString As String In elementsDossier
                    Dim newDrow As DataRow = tableFoldersDecoupageDuplication.NewRow()
                    newDrow.Item(0) = elementString
                    newDrow.Item(1) = elementString
                    tableFoldersDecoupageDuplication.Rows.Add(newDrow)
                    GlobalSettings.folders.Add(New InfoFolder(elementString, elementString, 0, "*.*"))
                Next
            End If
            ' Adds the six display columns and binds the grid to the table just filled. It adds
            ' columns on each call, so it is meant to run once per form.
            InitializeGridViewFoldersDecoupage()

            ' Mode dupliquer ?
            Me.Dupli_chkDupliquer.Checked = fichier.Read(Dupli_chkDupliquer.Name, "False")

            ' Charger les actions Diverses 
            ChargerForm_Divers()

            ' Charger les actions personnalisées
            ChargerForm_TabPersonnalise()

            ' Runs after ChargerForm_TabPersonnalise, whose RefreshGrillePerso has already built
            ' its descriptions; those descriptions look account lists up by name through
            ' General.GetListeCompteFromNomListe.
            ChargerForm_ListeCompte()

            ' Same decoding as the cut folders: invalid Base64 is ignored and the list box keeps
            ' only what the designer put in it.
            Dim encodedStrScan = fichier.Read(ScanFolder_lbListeDossiers.Name, "")

            Dim strScan As String = String.Empty
            If Not String.IsNullOrEmpty(encodedStrScan) Then
                Try
                    Dim b As Byte() = Convert.FromBase64String(encodedStrScan)
                    strScan = Encoding.UTF8.GetString(b)
                Catch ex As Exception

                End Try
            End If
            If Not String.IsNullOrEmpty(strScan) Then

                Dim elementsScanFolder As String() = strScan.Split((General.separatorFolders))
                For Each elementString As String In elementsScanFolder
                    ScanFolder_lbListeDossiers.Items.Add(elementString)
                Next
            End If
            ' Default suffix "_cut" and pattern "*.*" are used when the keys were never saved.
            ScanFolder_txtSuffixeFichiersDecoupes.Text = fichier.Read(ScanFolder_txtSuffixeFichiersDecoupes.Name, "_cut")
            ScanFolder_txtExtensionToScan.Text = fichier.Read(ScanFolder_txtExtensionToScan.Name, "*.*")

            ' Divers 
            divers_rbNePasHorodaterNiSupprimer.Checked = fichier.Read(divers_rbNePasHorodaterNiSupprimer.Name, "True")
            ' Setting these radio buttons fires divers_rbSupprimerFichier_CheckedChanged, which
            ' returns at once during loading.
            divers_rbSupprimerFichier.Checked = fichier.Read(divers_rbSupprimerFichier.Name, "False")
            divers_rbHorodaterFichier.Checked = fichier.Read(divers_rbHorodaterFichier.Name, "False")
            divers_cbModifierExtension.Checked = fichier.Read(divers_cbModifierExtension.Name, "False")
            divers_cbDeplacerDossier.Checked = fichier.Read(divers_cbDeplacerDossier.Name, "False")
            divers_txtNouvelleExtension.Text = fichier.Read(divers_txtNouvelleExtension.Name, "")
            divers_txtNouveauDossier.Text = fichier.Read(divers_txtNouveauDossier.Name, "")
        Catch ex As Exception
            ' The stack trace goes to the log, and the user sees only the message.
            AddLog("Erreur lors du chargement de la form : " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
            MessageBox.Show("Erreur lors du chargement : " + ex.Message, "Erreur lors du chargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Placed after the Try so that a failed load still enables the CheckedChanged handlers.
        _isFormLoading = False
    End Sub

    ''' <summary>
    ''' Restores the last test file name and shows the existing log. The text box is changed only
    ''' when a name was stored, so the designer text stays otherwise. The log is read from
    ''' log\logScriptPostTeletrans.txt under the startup folder using code page 1252; the refresh
    ''' and test buttons read General.CheminCompletFichierLog instead.
    ''' </summary>
    Private Sub ChargerForm_Divers()
        Dim sNomFichierTest As String = String.Empty
        Dim fichier As New FileIni

        sNomFichierTest = fichier.Read(txtNomFichierTest.Name, "")
        If Not String.IsNullOrEmpty(sNomFichierTest) Then
            txtNomFichierTest.Text = sNomFichierTest
        End If


        ' Charger les logs

        Dim path As String = IO.Path.Combine(Application.StartupPath, "log", "logScriptPostTeletrans.txt")
        If IO.File.Exists(path) Then
            rtbLogs.Text = File.ReadAllText(path, Encoding.GetEncoding(1252))
        End If
    End Sub

    ''' <summary>
    ''' Escape saves and then closes even when Enregistrer reported an error, because Enregistrer
    ''' handles its own exceptions. F5 rebuilds the custom-action grid only when its tab is the
    ''' selected one.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' [Echap] pour quitter
        If e.KeyCode = Keys.Escape Then
            ' Enregistrement avant sortir
            Enregistrer()
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            ' Si la tab personnalisée est active
            If Me.TabControl2.SelectedTab.Name.Equals(tabPagePerso.Name) Then
                RefreshGrillePerso()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as Escape: save, then close regardless of the save's outcome.
    ''' </summary>
    Private Sub sbQuitter_Click(sender As Object, e As EventArgs) Handles sbQuitter.Click
        Enregistrer()
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Dupli_SupprimerItems()
    End Sub

    Private Sub Dupli_SupprimerItems()
    End Sub

    ''' <summary>
    ''' Checks for the log file under the startup folder, then asks the shell to open it through
    ''' Process.Start with a path relative to the working directory.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        ' Affichage de l'aide
        Dim path As String = IO.Path.Combine(Application.StartupPath, "log", "logScriptPostTeletrans.txt")
        If IO.File.Exists(path) Then
            System.Diagnostics.Process.Start(IO.Path.Combine("log", "logScriptPostTeletrans.txt"))
        End If
    End Sub

#Region "Actions Personnalisées"
    ''' <summary>
    ''' The dialog returns its result through Tag; Tag left as Nothing means nothing was entered.
    ''' The new action is appended as the last row, so it gets the lowest priority. The table is not
    ''' written here; it is saved at the next Enregistrer.
    ''' </summary>
    Private Sub Perso_sbAdd_Click(sender As Object, e As EventArgs) Handles Perso_sbAdd.Click
        Using frm As New FormAjoutPerso
            frm.ShowDialog()
            If frm.Tag IsNot Nothing Then
                Dim newElement As FormAjoutPerso.ElementsFormAjoutPerso = DirectCast(frm.Tag, FormAjoutPerso.ElementsFormAjoutPerso)
                If dtActionsPersonnalisees Is Nothing Then
                    dtActionsPersonnalisees = New DataTable
                End If

                ' A table loaded from an empty key has no columns, so the first action added
                ' creates InfoPerso.
                If dtActionsPersonnalisees.Columns.Count = 0 Then
                    dtActionsPersonnalisees.Columns.Add("InfoPerso")
                End If
                Dim dr As DataRow = dtActionsPersonnalisees.NewRow
                dr(0) = General.SerializeObjectToXML(newElement, GetType(FormAjoutPerso.ElementsFormAjoutPerso))
                dtActionsPersonnalisees.Rows.Add(dr)

                RefreshGrillePerso()
            End If



        End Using
    End Sub
    ''' <summary>
    ''' Starts from a fresh named table so that WriteXml in Enregistrer works even when nothing was
    ''' stored. If the XML yields a table, that table replaces it. On any error the failure is only
    ''' logged and the fresh, possibly column-less table is kept.
    ''' </summary>
    Private Sub ChargerForm_TabPersonnalise()
        Try

            Dim myDataSet = New DataSet()
            dtActionsPersonnalisees = New DataTable
            dtActionsPersonnalisees.TableName = "dtActionsPersonnalisees"
            Dim fichier As New FileIni
            Dim dataSerializedB64 As String = fichier.Read("dtActionsPersonnalisees", "")


            If Not String.IsNullOrEmpty(dataSerializedB64) Then

                ' The stored text is the Base64 written by Enregistrer; ReadXml infers the table
                ' and its columns from the XML it finds.
                Using myStream As MemoryStream = GenerateStreamFromStringB64(dataSerializedB64)

                    myDataSet.ReadXml(myStream)
                    ' When the XML yields no table, the fresh empty table built above is kept.
                    If myDataSet IsNot Nothing AndAlso myDataSet.Tables IsNot Nothing AndAlso myDataSet.Tables.Count > 0 Then
                        dtActionsPersonnalisees = myDataSet.Tables(0)
                    End If

                End Using

                RefreshGrillePerso()
            End If

        Catch ex As Exception
            General.AddLog("ChargerForm_TabPersonnalise > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Same loading pattern as the custom actions, but Tables(0) is taken without a count check. If
    ''' the XML yields no table, IndexOutOfRangeException is caught and logged and the fresh empty
    ''' dtListeCompte is kept; the add handler then creates its Nom and Liste columns.
    ''' </summary>
    Private Sub ChargerForm_ListeCompte()
        Try

            Dim myDataSet = New DataSet()
            dtListeCompte = New DataTable
            dtListeCompte.TableName = "dtListeCompte"
            Dim fichier As New FileIni
            Dim dataSerializedB64 As String = fichier.Read("dtListeCompte", "")

            If Not String.IsNullOrEmpty(dataSerializedB64) Then


                Using myStream As MemoryStream = GenerateStreamFromStringB64(dataSerializedB64)

                    myDataSet.ReadXml(myStream)
                    dtListeCompte = myDataSet.Tables(0)

                End Using

                RefreshGrilleListeCompte()
            End If

        Catch ex As Exception
            General.AddLog("ChargerForm_ListeCompte > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears Perso_dgv and rebuilds it row by row from dtActionsPersonnalisees. Each row's XML is
    ''' deserialized and turned into a readable "Si : ... Alors : ..." text, and the 1-based counter
    ''' becomes the priority column. Any exception, such as XML that will not deserialize, is logged
    ''' and the grid is left with the rows built so far.
    ''' </summary>
    Private Sub RefreshGrillePerso()
        Try
            Perso_dgv.Rows.Clear()

            Dim i As Int32 = 0
            For Each row As DataRow In dtActionsPersonnalisees.Rows
                i += 1
                ' Déserialzer les données
                Dim serializedString As String = Convert.ToString(row(0))
                Dim data As FormAjoutPerso.ElementsFormAjoutPerso = DirectCast(General.DeserializeXMLToObject(serializedString, GetType(FormAjoutPerso.ElementsFormAjoutPerso)), FormAjoutPerso.ElementsFormAjoutPerso)
                Dim description As String = String.Empty

                ' Global actions describe one condition and a list of actions. The other branch
                ' describes name filters followed by one block for each rule stored in
                ' Parcours_dgv.
                If data.Global_rbActionGlobalesSurFichier Then
                    description = "Si : " + Environment.NewLine
                    description += "            " & data.cboCondition & " '" & data.txtCondition & "' : " & vbCrLf
                    Dim listeDescripAction As New List(Of String)
                    If data.chkDecoupage Then
                        Dim descType As String = "Extrait"
                        ' The type label defaults to "Extrait" and reads "CODA" only for that enum
                        ' value.
                        If data.Globales_TypeFichierADecouper = FormAjoutPerso.ElementsFormAjoutPerso.EnumTypeDecoupage.CODA Then
                            descType = "CODA"
                        End If
                        listeDescripAction.Add(String.Format("            - Découper le fichier (Type de Fichier : {0})", descType))
                    End If

                    If data.chkRenommerFichierSansExtension Then
                        listeDescripAction.Add("            - Renommer le fichier sans extension en " + data.txtRenommageSansExtension)
                    End If

                    If data.chkRenommerExtension Then
                        listeDescripAction.Add("            - Renommer l'extension en " + data.txtRenommageExtension)
                    End If

                    ' rbAction is matched on the exact strings "Déplacer" and "Dupliquer"; any
                    ' other value adds no line. Folder lines are joined with commas: "C:\a" CRLF
                    ' "C:\b" is shown as "C:\a,C:\b".
                    Select Case data.rbAction
                        Case "Déplacer"
                            listeDescripAction.Add("            - Déplacer vers : " & data.rtbDossiers.Replace(vbCrLf, ","))
                        Case "Dupliquer"
                            listeDescripAction.Add("            - Copier vers : " & data.rtbDossiers.Replace(vbCrLf, ","))
                    End Select
                    If data.chkConserverFichierOrigine Then
                        listeDescripAction.Add("            - Conserver le fichier d'origine")
                    End If
                    description = description + "Alors : " + Environment.NewLine + String.Join(Environment.NewLine, listeDescripAction.ToArray)

                Else
                    ' sSeparator is empty for the first filter and a newline afterwards, so
                    ' filters are stacked without a leading blank line. With the start filter
                    ' "FAC" and the extension filter "txt", the text is "Si :" followed by the two
                    ' "+" lines.
                    description = "Si : " & Environment.NewLine
                    Dim sSeparator As String = ""
                    If data.Parcours_chkNomCommence Then
                        description += sSeparator + "     + Le fichier commence par '" + data.Parcours_txtNomCommence + "'"
                        sSeparator = Environment.NewLine
                    End If

                    If data.Parcours_chkNomContient Then
                        description += sSeparator + "     + Le fichier contient '" + data.Parcours_txtNomContient + "'"
                        sSeparator = Environment.NewLine
                    End If

                    If data.Parcours_chkNomTermine Then
                        description += sSeparator + "     + Le nom du fichier se termine par '" + data.Parcours_txtNomTermine + "'"
                        sSeparator = Environment.NewLine
                    End If

                    If data.Parcours_chkExtension Then
                        description += sSeparator + "     + L'extension du fichier est '" + data.Parcours_txtExtension + "'"
                        sSeparator = Environment.NewLine
                    End If

                    Dim listeDescripAction As New List(Of String)
                    ' Parcours_dgv holds a serialized table with one row per rule.
                    Dim tempDatatableFichiers As DataTable = General.DeserializeStringToDatatable(data.Parcours_dgv)
                    Dim numAction As Int32 = 0 ' Numéro de la règle en cours
                    Dim nbRegles As Boolean = False

                    ' Rule headers appear only when there are at least two rules; a single rule is
                    ' listed without "Action n°1". A missing or empty table becomes a new empty
                    ' table, so the loop below does nothing.
                    If tempDatatableFichiers IsNot Nothing AndAlso tempDatatableFichiers.Rows.Count > 1 Then
                        nbRegles = True
                    ElseIf tempDatatableFichiers Is Nothing OrElse tempDatatableFichiers.Rows.Count = 0 Then
                        tempDatatableFichiers = New DataTable
                    End If

                    For Each newRow As DataRow In tempDatatableFichiers.Rows
                        ' Déserialiser toutes les données du datagridview associé
                        numAction += 1

                        If nbRegles Then
                            listeDescripAction.Add("-----------------------------------------------------")
                            listeDescripAction.Add("   - Action n°" & numAction & " : ")
                            listeDescripAction.Add("")
                        End If

                        ' Rule columns by position: 0 is the serialized
                        ' ElementsFormParcoursFichier, 1 the account-list name, 2 the destination
                        ' folder, 3 the new name, 4 the new extension and 5 the action text.
                        Dim serializedStringAction As String = General.TransformeCStr(newRow(0), False, True)
                        Dim dataAction As FormParcoursFichier.ElementsFormParcoursFichier = DirectCast(General.DeserializeXMLToObject(serializedStringAction, GetType(FormParcoursFichier.ElementsFormParcoursFichier)), FormParcoursFichier.ElementsFormParcoursFichier)

                        Dim nomListeComptes As String = General.TransformeCStr(newRow(1), False, True)
                        Dim dossierDestination As String = General.TransformeCStr(newRow(2), False, True)
                        Dim nouveauNomdossier As String = General.TransformeCStr(newRow(3), False, True)
                        Dim nouvelleExtension As String = General.TransformeCStr(newRow(4), False, True)
                        Dim action As String = General.TransformeCStr(newRow(5), False, True)

                        ' Condition : Ne pas comptes dans la liste
                        If dataAction.chkListeComptesAExclure Then
                            ' Both branches list the accounts of the named list, joined with ", ".
                            ' Only the leading sentence differs: accounts excluded from the output
                            ' file versus accounts the file belongs to.
                            listeDescripAction.Add(vbCrLf & "Liste de comptes à exclure du fichier final  : '" & nomListeComptes & "', contenant les comptes suivants : " + Environment.NewLine)
                            Dim strListeComptesExclusionSeparator As String = String.Join(", ", General.GetListeCompteFromNomListe(nomListeComptes).ToArray())
                            listeDescripAction.Add(strListeComptesExclusionSeparator)
                        Else
                            ' Dans la liste de comptes
                            listeDescripAction.Add(vbCrLf & "Le fichier appartient à la liste des comptes '" & nomListeComptes & "' : ")
                            Dim strListeComptesSeparator As String = String.Join(", ", General.GetListeCompteFromNomListe(nomListeComptes).ToArray())
                            listeDescripAction.Add(strListeComptesSeparator)
                        End If
                        listeDescripAction.Add("")

                        listeDescripAction.Add("     + Parcours du fichier puis récupération des comptes contenus dans cette liste")
                        listeDescripAction.Add("Puis : ")

                        ' Condition : redirige vers le dossier
                        If dossierDestination <> "Inchangé" Then
                            ' "Inchangé" is the marker for an unchanged folder or name, while the
                            ' extension uses the feminine "Inchangée". The comparisons are exact,
                            ' so any other spelling is shown as a change.
                            listeDescripAction.Add("     + Ecriture dans le dossier de destination : '" & dossierDestination & "'")
                        End If

                        If nouveauNomdossier <> "Inchangé" Then
                            listeDescripAction.Add("     + Modification du nom du fichier de destination en '" & nouveauNomdossier & "'")
                        End If

                        If nouvelleExtension <> "Inchangée" Then
                            listeDescripAction.Add("     + Modification de l'extension de destination en '" & nouvelleExtension & "'")
                        End If

                        ' The action column's text is shown as stored.
                        listeDescripAction.Add("     + " & action)
                    Next

                    description += Environment.NewLine + String.Join(Environment.NewLine, listeDescripAction.ToArray)
                    ' The keep-original flag is added once after all rules, not for each rule.
                    If data.Parcours_chkConserverFichierOrigine Then
                        description += Environment.NewLine + "     + Conserver le fichier d'origine"
                    End If


                End If

                ' Liste des actions
                If Perso_dgv.Columns.Count = 0 Then
                    ' Columns are created when the first row is added, so with an empty table and
                    ' a grid that never had columns, Columns(1) below throws and the exception is
                    ' logged.
                    Dim colTempPriorite As New DataGridViewTextBoxColumn
                    colTempPriorite.Name = "Priorité"
                    colTempPriorite.HeaderText = "Priorité"
                    Perso_dgv.Columns.Add(colTempPriorite)

                    ' Colonne qui va contenir les sources ou destinations
                    Dim colAction As New DataGridViewTextBoxColumn
                    colAction.Name = "Action"
                    colAction.HeaderText = "Action"
                    Perso_dgv.Columns.Add(colAction)
                End If
                ' Column 0 gets the 1-based priority and column 1 the description.
                Perso_dgv.Rows.Add(i, description)
            Next
            ' Wrapping and AllCells row sizing let multi-line descriptions show in full; the
            ' priority column is then pinned at 50 pixels after the fill sizing.
            Perso_dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Perso_dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            Perso_dgv.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Perso_dgv.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Perso_dgv.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            Perso_dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Perso_dgv.AutoResizeColumns()
            Perso_dgv.Columns(0).Width = 50
            Perso_dgv.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Mode Non triable
            For Each column As DataGridViewColumn In Perso_dgv.Columns
                ' A non-sortable grid keeps grid row k matched to table row k, which the modify,
                ' delete and priority handlers rely on when they index dtActionsPersonnalisees
                ' with grid row indexes.
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
            General.AddLog("RefreshGrillePerso > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the row of the first selected cell as the table index, which works because the grid
    ''' cannot be sorted. The dialog is opened on the stored XML. The edited result replaces the
    ''' row's text, then the grid is rebuilt and the save button is clicked, so unlike adding, an
    ''' edit is saved at once.
    ''' </summary>
    Private Sub Perso_sbModifier_Click(sender As Object, e As EventArgs) Handles Perso_sbModifier.Click
        If Perso_dgv.SelectedCells.Count > 0 Then
            Dim rowSelected As Int32 = Perso_dgv.SelectedCells.Item(0).RowIndex

            ' Guards against a grid row with no table row behind it.
            If dtActionsPersonnalisees.Rows().Count > rowSelected Then
                Dim serializedString As String = CStr(dtActionsPersonnalisees.Rows(rowSelected).Item(0))
                Using fa As New FormAjoutPerso(serializedString)

                    fa.ShowDialog()
                    If fa.Tag IsNot Nothing Then
                        Dim newElement As FormAjoutPerso.ElementsFormAjoutPerso = DirectCast(fa.Tag, FormAjoutPerso.ElementsFormAjoutPerso)
                        If dtActionsPersonnalisees Is Nothing Then
                            dtActionsPersonnalisees = New DataTable
                        End If

                        If dtActionsPersonnalisees.Columns.Count = 0 Then
                            dtActionsPersonnalisees.Columns.Add("InfoPerso")
                        End If
                        dtActionsPersonnalisees.Rows(rowSelected).Item(0) = General.SerializeObjectToXML(newElement, GetType(FormAjoutPerso.ElementsFormAjoutPerso))

                        RefreshGrillePerso()
                        sbEnregistrer.PerformClick()

                    End If
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects each selected row once, asks for confirmation and removes the table rows. The grid
    ''' is then rebuilt, but the table is saved only at the next Enregistrer.
    ''' </summary>
    Private Sub Perso_sbSupprimer_Click(sender As Object, e As EventArgs) Handles Perso_sbSupprimer.Click
        If Perso_dgv.SelectedCells.Count > 0 Then
            Dim listRowIndex As New List(Of Int32)

            ' Faire en sorte que chaque ligne apparaisse une fois
            For Each cell As DataGridViewCell In Perso_dgv.SelectedCells
                If Not listRowIndex.Contains(cell.RowIndex) Then
                    listRowIndex.Add(cell.RowIndex)
                End If
            Next

            Dim msgConfirmation As String
            If listRowIndex.Count > 1 Then
                msgConfirmation = "Voulez-vous supprimer les actions sélectionnées ?"
            Else
                msgConfirmation = "Voulez-vous supprimer l'action sélectionnée ?"
            End If

            Dim msg = MessageBox.Show(msgConfirmation, "Supprimer", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If msg = DialogResult.Yes Then

                ' Removing from the highest index down keeps the remaining indexes valid: with
                ' rows 1 and 3 selected, removing 1 first would shift the old row 3 to index 2.
                listRowIndex.Sort()
                listRowIndex.Reverse()

                For Each rowIndex As Int32 In listRowIndex

                    dtActionsPersonnalisees.Rows.RemoveAt(rowIndex)


                Next

                RefreshGrillePerso()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected action one place up by swapping its stored XML with the row above,
    ''' rebuilds the grid and moves the current cell along with it. Only a selection of several full
    ''' rows is refused; with cell selection SelectedRows stays 0, and the row of SelectedCells(0)
    ''' is the one moved. For example, with row 2 selected, rows 2 and 1 swap and the cursor goes to
    ''' row 1.
    ''' </summary>
    Private Sub sbPrioriteUp_Click(sender As Object, e As EventArgs) Handles sbPrioriteUp.Click
        If Perso_dgv.SelectedCells.Count = 0 Then
            Exit Sub
        End If

        If Perso_dgv.SelectedRows.Count > 1 Then
            Exit Sub
        End If
        Dim cellModified As DataGridViewCell = Perso_dgv.SelectedCells().Item(0)
        Dim cellModifiedRowIndex As Int32 = cellModified.RowIndex
        Dim cellModifiedColumnIndex As Int32 = cellModified.ColumnIndex

        ' Préparer la futur ligne vers laquelle il faudra monter

        cellModifiedRowIndex = cellModifiedRowIndex - 1
        Dim rowSelected As Int32 = Perso_dgv.SelectedCells().Item(0).RowIndex
        Dim rowToChange = rowSelected - 1

        ' The top row has nothing above it, so rowToChange is -1 and nothing changes.
        If rowToChange = -1 Then
            Exit Sub
        End If

        ' Only column 0 is swapped, which is the whole row's content since the table has just
        ' InfoPerso.
        Dim changedElement1 As String = dtActionsPersonnalisees.Rows(rowSelected).Item(0)
        Dim changedElement2 As String = dtActionsPersonnalisees.Rows(rowToChange).Item(0)


        dtActionsPersonnalisees.Rows(rowSelected).Item(0) = changedElement2
        dtActionsPersonnalisees.Rows(rowToChange).Item(0) = changedElement1

        RefreshGrillePerso()

        ' RefreshGrillePerso rebuilt every row, so the moved item is reselected at its new index,
        ' computed earlier as the old index minus 1.
        Perso_dgv.CurrentCell = Perso_dgv.Rows(cellModifiedRowIndex).Cells.Item(cellModifiedColumnIndex)

    End Sub

    ''' <summary>
    ''' Mirror of sbPrioriteUp_Click: swaps with the row below and follows the item down.
    ''' </summary>
    Private Sub sbPrioriteDown_Click(sender As Object, e As EventArgs) Handles sbPrioriteDown.Click

        If Perso_dgv.SelectedCells.Count = 0 Then
            Exit Sub
        End If

        If Perso_dgv.SelectedRows.Count > 1 Then
            Exit Sub
        End If
        Dim cellModified As DataGridViewCell = Perso_dgv.SelectedCells().Item(0)
        Dim cellModifiedRowIndex As Int32 = cellModified.RowIndex
        Dim cellModifiedColumnIndex As Int32 = cellModified.ColumnIndex

        ' Préparer la futur ligne vers laquelle il faudra descendre

        cellModifiedRowIndex = cellModifiedRowIndex + 1
        Dim rowSelected As Int32 = Perso_dgv.SelectedCells().Item(0).RowIndex
        Dim rowToChange = rowSelected + 1
        ' With 3 rows and index 2 selected, rowToChange is 3, which is not below the count 3, so
        ' the last row stays in place.
        Dim maxRow As Int32 = dtActionsPersonnalisees.Rows().Count
        If maxRow <= rowToChange Then
            Exit Sub
        End If

        Dim changedElement1 As String = dtActionsPersonnalisees.Rows(rowSelected).Item(0)
        Dim changedElement2 As String = dtActionsPersonnalisees.Rows(rowToChange).Item(0)


        dtActionsPersonnalisees.Rows(rowSelected).Item(0) = changedElement2
        dtActionsPersonnalisees.Rows(rowToChange).Item(0) = changedElement1

        RefreshGrillePerso()

        Perso_dgv.CurrentCell = Perso_dgv.Rows(cellModifiedRowIndex).Cells.Item(cellModifiedColumnIndex)
    End Sub
#End Region

#Region "Liste de Comptes"
    ''' <summary>
    ''' The dialog result comes back through Tag. A table loaded from an empty key has no columns,
    ''' so Nom and Liste are created before the first row. The row is appended, the account lists
    ''' are saved through SauvegarderListeCompte, and then the full save runs as well before the
    ''' grid is rebound.
    ''' </summary>
    Private Sub ListeCompte_sbAjouter_Click(sender As Object, e As EventArgs) Handles ListeCompte_sbAjouter.Click
        Using frm As New FormListeCompte
            frm.ShowDialog()

            If frm.Tag IsNot Nothing Then
                Dim newElement As FormListeCompte.ElementsFormListeCompte = DirectCast(frm.Tag, FormListeCompte.ElementsFormListeCompte)
                Dim serializedString As String = General.SerializeObjectToXML(newElement, GetType(FormListeCompte.ElementsFormListeCompte))


                ' Liste de comptes
                If dtListeCompte.Columns.Count = 0 Then
                    ' Initialiser les colonnes
                    dtListeCompte.Columns.Add("Nom")
                    dtListeCompte.Columns.Add("Liste")
                End If
                Dim dr As DataRow = dtListeCompte.NewRow
                dr(0) = newElement.Nom
                dr(1) = newElement.ListeCompte
                dtListeCompte.Rows.Add(dr)

                SauvegarderListeCompte(dtListeCompte)

                sbEnregistrer_Click(Nothing, Nothing)
                RefreshGrilleListeCompte()

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Rebinds ListeCompte_dgv to dtListeCompte and resizes it: the Liste column wraps and fills,
    ''' and rows grow to fit. The column-0 width of 200 is applied only when changeWidth is True,
    ''' which only the tab change passes.
    ''' </summary>
    Private Sub RefreshGrilleListeCompte(Optional changeWidth As Boolean = False)
        Try

            ' Unbound first: Mono ignores a rebind to the same table, whose columns may be new.
            ListeCompte_dgv.DataSource = Nothing
            ListeCompte_dgv.DataSource = dtListeCompte
            ListeCompte_dgv.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            If ListeCompte_dgv.Columns.Count > 1 Then
                ListeCompte_dgv.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                ListeCompte_dgv.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
            ListeCompte_dgv.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            ListeCompte_dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ListeCompte_dgv.AutoResizeColumns()

            ' Column 0 is styled only when it exists, so an unbound or empty grid skips this
            ' block.
            If ListeCompte_dgv IsNot Nothing AndAlso
                ListeCompte_dgv.Columns IsNot Nothing AndAlso
                ListeCompte_dgv.Columns.Count > 0 AndAlso ListeCompte_dgv.Columns(0) IsNot Nothing Then

                ' Dans certains cas, la modif de la taille de la colonne font basculer le programme
                ' tableau vide -> l'appel de width = 200 plante  
                Try

                    If changeWidth = True Then
                        ListeCompte_dgv.Columns(0).Width = 200
                    End If
                Catch ex As Exception
                    ' A width failure is logged through MyLog and does not stop the alignment step
                    ' below.
                    MyLog.Error(String.Format("Erreur > {0} {1}", ex.Message, ex.StackTrace))
                End Try

                ListeCompte_dgv.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
        Catch ex As Exception
            General.AddLog("RefreshGrilleListeCompte > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the DataRow behind the first selected cell, opens the dialog with its name and
    ''' accounts, and writes the result back into that same row. The bound grid shows the change,
    ''' and the account lists are saved. Double-clicking the grid also comes here.
    ''' </summary>
    Private Sub ListeCompte_sbModifier_Click(sender As Object, e As EventArgs) Handles ListeCompte_sbModifier.Click
        If ListeCompte_dgv.SelectedCells.Count > 0 Then

            ' The grid can be sorted by name, so the table row is taken from the grid row.
            Dim drListe As DataRow = CType(ListeCompte_dgv.SelectedCells.Item(0).OwningRow.DataBoundItem, DataRowView).Row
            Dim nomListe As String = CStr(drListe(0))
            Dim listeComptes As String = CStr(drListe(1))
            Using frm As New FormListeCompte(nomListe, listeComptes)

                frm.ShowDialog()

                If frm.Tag IsNot Nothing Then
                    Dim newElement As FormListeCompte.ElementsFormListeCompte = DirectCast(frm.Tag, FormListeCompte.ElementsFormListeCompte)
                    Dim serializedString As String = General.SerializeObjectToXML(newElement, GetType(FormListeCompte.ElementsFormListeCompte))

                    ' Only needed when the table has no columns; a row taken from the grid means
                    ' columns already exist.
                    If dtListeCompte.Columns.Count = 0 Then
                        ' Initialiser les colonnes
                        dtListeCompte.Columns.Add("Nom")
                        dtListeCompte.Columns.Add("Liste")
                    End If
                    drListe(0) = newElement.Nom
                    drListe(1) = newElement.ListeCompte
                    SauvegarderListeCompte(dtListeCompte)

                    RefreshGrilleListeCompte()

                End If

            End Using
        End If
    End Sub

    ''' <summary>
    ''' Collects the distinct selected grid rows, confirms, removes the matching table rows, then
    ''' saves and rebinds once after all removals. The Delete key on the grid comes here too.
    ''' </summary>
    Private Sub ListeCompte_sbSupprimer_Click(sender As Object, e As EventArgs) Handles ListeCompte_sbSupprimer.Click
        If ListeCompte_dgv.SelectedCells.Count > 0 Then
            Dim listRowIndex As New List(Of Int32)

            ' Faire en sorte que chaque ligne apparaisse une fois
            For Each cell As DataGridViewCell In ListeCompte_dgv.SelectedCells
                If Not listRowIndex.Contains(cell.RowIndex) Then
                    listRowIndex.Add(cell.RowIndex)
                End If
            Next

            Dim msgConfirmation As String

            If listRowIndex.Count > 1 Then
                msgConfirmation = "Voulez-vous supprimer les listes sélectionnées ?"
            Else
                msgConfirmation = "Voulez-vous supprimer la liste sélectionnée ?"
            End If

            Dim msg = MessageBox.Show(msgConfirmation, "Supprimer", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If msg = DialogResult.Yes Then

                ' Grid rows are removed from the last one up, through the table row each shows
                ' (the grid can be sorted by name).
                listRowIndex.Sort()
                listRowIndex.Reverse()
                For Each rowIndex As Int32 In listRowIndex
                    dtListeCompte.Rows.Remove(CType(ListeCompte_dgv.Rows(rowIndex).DataBoundItem, DataRowView).Row)
                Next
                ' Account lists are written right after deletion, unlike custom actions, which
                ' wait for the next full save.
                SauvegarderListeCompte(dtListeCompte)
                RefreshGrilleListeCompte()
            End If
        End If
    End Sub
    Private Sub ListeCompte_dgv_DoubleClick(sender As Object, e As EventArgs) Handles ListeCompte_dgv.DoubleClick
        ListeCompte_sbModifier_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Delete runs the same confirmation as the delete button; F5 rebinds without changing the
    ''' column width.
    ''' </summary>
    Private Sub ListeCompte_dgv_KeyDown(sender As Object, e As KeyEventArgs) Handles ListeCompte_dgv.KeyDown

        ' [Suppr], on supprime !
        If e.KeyCode = Keys.Delete Then
            ListeCompte_sbSupprimer_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F5 Then
            RefreshGrilleListeCompte()
        End If
    End Sub
#End Region

#Region "Test"
    ''' <summary>
    ''' Runs the same processing that service mode runs, in-process, on the chosen test file, then
    ''' shows the updated log. Nothing happens when the file name is empty.
    ''' </summary>
    Private Sub sbTester_Click(sender As Object, e As EventArgs) Handles sbTester.Click
        If Not String.IsNullOrEmpty(txtNomFichierTest.Text) Then
            ExecuterActionsModeService(txtNomFichierTest.Text)
            rtbLogs.Text = File.ReadAllText(General.CheminCompletFichierLog, Encoding.GetEncoding(1252))
        End If
    End Sub

    ''' <summary>
    ''' The chosen test file is written at once under the text box's name, which ChargerForm_Divers
    ''' reads back on the next start.
    ''' </summary>
    Private Sub sbParcourirFichierTest_Click(sender As Object, e As EventArgs) Handles sbParcourirFichierTest.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtNomFichierTest.Text = OpenFileDialog1.FileName
            Dim fichier As New FileIni
            fichier.Write(txtNomFichierTest.Name, txtNomFichierTest.Text)
        End If
    End Sub

    ''' <summary>
    ''' After confirmation the log file is deleted and the view cleared. Any deletion error is
    ''' swallowed, and the view is then left as it was.
    ''' </summary>
    Private Sub sbPurger_Click(sender As Object, e As EventArgs) Handles sbPurger.Click
        Dim msg = MessageBox.Show("Etes-vous certain de purger les logs ?", "Purger les logs", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If msg = DialogResult.Yes Then
            Try
                IO.File.Delete(General.CheminCompletFichierLog)
                rtbLogs.Clear()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads the log only when the file exists, so after a purge the view stays empty.
    ''' </summary>
    Private Sub sbRefreshLogs_Click(sender As Object, e As EventArgs) Handles sbRefreshLogs.Click
        ' Charger les logs
        If IO.File.Exists(General.CheminCompletFichierLog) Then
            rtbLogs.Text = File.ReadAllText(General.CheminCompletFichierLog, Encoding.GetEncoding(1252))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Same entry point as the modify button, acting on the current selection.
    ''' </summary>
    Private Sub Perso_dgv_DoubleClick(sender As Object, e As EventArgs) Handles Perso_dgv.DoubleClick
        Perso_sbModifier_Click(Nothing, Nothing)
    End Sub

    Private Sub Perso_dgv_KeyDown(sender As Object, e As KeyEventArgs) Handles Perso_dgv.KeyDown
        If e.KeyCode = Keys.Delete Then
            Perso_sbSupprimer_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every tab switch rebuilds both grids, with the 200-pixel account-name width, and re-applies
    ''' the divers_* visibility rules. After loading, this is the first place those rules run, since
    ''' their handlers were muted during ChargerForm.
    ''' </summary>
    Private Sub TabControl2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl2.SelectedIndexChanged
        RefreshGrilleListeCompte(True)
        RefreshGrillePerso()
        RefreshDivers()

    End Sub

    ''' <summary>
    ''' The handlers ignore their arguments, so they are called with Nothing. The delete handler
    ''' runs last, so when deletion is chosen it hides everything the first two may have shown.
    ''' </summary>
    Private Sub RefreshDivers()
        divers_cbDeplacerDossier_CheckedChanged(Nothing, Nothing)
        divers_cbModifierExtension_CheckedChanged(Nothing, Nothing)
        divers_rbSupprimerFichier_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        lblResult.Visible = False
        Timer1.Stop()
    End Sub

    ''' <summary>
    ''' Adds the folder returned through Tag unless an equal string is already listed; the
    ''' comparison is case-sensitive, so "C:\Data" and "c:\data" can both be added. Changes are
    ''' saved at the next Enregistrer.
    ''' </summary>
    Private Sub ScanFolder_sbAdd_Click(sender As Object, e As EventArgs) Handles ScanFolder_sbAdd.Click
        Using frm As New FormAjoutDossier
            frm.ShowDialog()
            If frm.Tag IsNot Nothing Then
                Dim folder As String = General.TransformeCStr(frm.Tag, False, True)
                If Not String.IsNullOrEmpty(folder) Then
                    If ScanFolder_lbListeDossiers.Items.Contains(folder) = False Then
                        ScanFolder_lbListeDossiers.Items.Add(folder)
                    End If

                End If
            End If
        End Using
    End Sub

    Private Sub ScanFolder_sbRemove_Click(sender As Object, e As EventArgs) Handles ScanFolder_sbRemove.Click

        ' Supprimer tout ce qui est sélectionné
        Dim itemsSelected As ListBox.SelectedObjectCollection = ScanFolder_lbListeDossiers.SelectedItems

        ' Walking from the last index down means each RemoveAt leaves the unvisited lower indexes
        ' unchanged.
        For i As Integer = ScanFolder_lbListeDossiers.Items.Count - 1 To 0 Step -1

            Dim element As String = CStr(ScanFolder_lbListeDossiers.Items(i))
            If itemsSelected.Contains(element) Then
                ScanFolder_lbListeDossiers.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub Decoup_chkModifierExtensionFichiersDecoupes_CheckedChanged(sender As Object, e As EventArgs)
        Decoup_txtExtension.Enabled = Decoup_chkModifierExtensionFichiersDecoupes.Checked
    End Sub

    Private Sub Dupli_chkModifierExtension_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Builds six columns whose order is relied on elsewhere: index 0 is the open icon and index 5
    ''' the delete icon, which the click and mouse-enter handlers test by number. Name, Pattern and
    ''' NbFiles are bound but hidden, and Path is the only text shown. AutoGenerateColumns is turned
    ''' off before DataSource is set, so binding adds no extra columns.
    ''' </summary>
    Private Sub InitializeGridViewFoldersDecoupage()
        Me.dataGridViewFolder.Columns.Add(New DataGridViewImageColumn() With {.Image = My.Resources.folder, .Name = "Icon", .HeaderText = "", .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells, .ToolTipText = "Visualiser le contenu du répertoire"})

        ' Ne sera pas affiché
        Me.dataGridViewFolder.Columns.Add(New DataGridViewColumn() With {.Name = "Name", .DataPropertyName = "Name", .HeaderText = "Répertoire", .CellTemplate = New DataGridViewTextBoxCell(), .Visible = False})

        Me.dataGridViewFolder.Columns.Add(New DataGridViewColumn() With {.Name = "Path", .DataPropertyName = "Path", .HeaderText = "Chemin complet du répertoire", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .CellTemplate = New DataGridViewTextBoxCell()})

        Dim cellStyle As New DataGridViewCellStyle()
        ' The Pattern column uses Consolas at the grid's own font size.
        cellStyle.Font = New Font("Consolas", Me.dataGridViewFolder.Font.Size, FontStyle.Regular)

        ' Fichiers contenus dans le dossier
        Me.dataGridViewFolder.Columns.Add(New DataGridViewColumn() With {.Name = "Pattern", .DataPropertyName = "Pattern", .HeaderText = "Fichiers", .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells, .Width = 50, .CellTemplate = New DataGridViewTextBoxCell(), .DefaultCellStyle = cellStyle, .Visible = False})

        ' Nombre de fichiers contenus dans le dossier
        Me.dataGridViewFolder.Columns.Add(New DataGridViewColumn() With {.Name = "NbFiles", .DataPropertyName = "NbFiles", .HeaderText = "Nb.", .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells, .Width = 40, .CellTemplate = New DataGridViewTextBoxCell(), .Visible = False})

        Me.dataGridViewFolder.Columns.Add(New DataGridViewImageColumn() With {.Image = My.Resources.delete_20, .Name = "IconDelete", .HeaderText = "", .ToolTipText = "Supprimer le répertoire", .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells})

        Me.dataGridViewFolder.AutoGenerateColumns = False
        Me.dataGridViewFolder.ShowCellErrors = True
        Me.dataGridViewFolder.RowTemplate.Height = 22
        Me.dataGridViewFolder.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        Me.dataGridViewFolder.RowHeadersVisible = False
        Me.dataGridViewFolder.AllowUserToDeleteRows = True
        Me.dataGridViewFolder.RowsDefaultCellStyle.BackColor = Color.White
        Me.dataGridViewFolder.DataSource = tableFoldersDecoupageDuplication
        Me.dataGridViewFolder.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245)


        Me.dataGridViewFolder.ClearSelection()

        ' Clears any row error text once an edit ends; ShowCellErrors is on, so such text would
        ' otherwise stay visible.
        AddHandler Me.dataGridViewFolder.CellEndEdit, AddressOf Me.dataGridView_CellEndEdit
        Me.dataGridViewFolder.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)
    End Sub

    Private Sub dataGridView_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)


        If TypeOf sender Is DataGridView Then
            Dim grid As DataGridView = CType(sender, DataGridView)

            grid.Rows(e.RowIndex).ErrorText = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Acts only on data rows (RowIndex &gt;= 0). A click on column 0 opens the row's Path with
    ''' Process.Start, and a failure is logged instead of shown.
    ''' </summary>
    Private Sub dataGridViewFolder_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridViewFolder.CellClick
        ' Removing the bound table row removes the grid row, so the folder is dropped at the next
        ' save.
        If e.ColumnIndex = 5 AndAlso e.RowIndex >= 0 Then
            tableFoldersDecoupageDuplication.Rows.Remove(CType(Me.dataGridViewFolder.Rows(e.RowIndex).DataBoundItem, DataRowView).Row)
        End If
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            Try
                Process.Start(Me.dataGridViewFolder.Rows(e.RowIndex).Cells("Path").Value.ToString())
            Catch ex As Exception
                AddLog(ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Header and row-header cells report index -1 and are skipped. Only the two icon columns get a
    ''' hand cursor and a tooltip; any other cell turns tooltips off for the grid.
    ''' </summary>
    Private Sub dataGridViewFolder_CellMouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridViewFolder.CellMouseEnter
        If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim grid = TryCast(sender, DataGridView)
        If e.ColumnIndex = 0 OrElse e.ColumnIndex = 5 Then
            grid.Cursor = Cursors.Hand
            grid.ShowCellToolTips = True

            grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = (If(e.ColumnIndex = 5, "Supprimer le répertoire", "Visualiser le contenu du répertoire"))
        Else
            grid.Cursor = Cursors.Arrow
            grid.ShowCellToolTips = False
        End If
    End Sub


    ''' <summary>
    ''' The extension box can be edited only while renaming of cut files is checked.
    ''' </summary>
    Private Sub Decoup_chkModifierExtensionFichiersDecoupes_CheckedChanged_1(sender As Object, e As EventArgs) Handles Decoup_chkModifierExtensionFichiersDecoupes.CheckedChanged
        Decoup_txtExtension.Enabled = Decoup_chkModifierExtensionFichiersDecoupes.Checked
    End Sub

    ''' <summary>
    ''' Adds the returned folder with no duplicate check; equal names are merged when Enregistrer
    ''' deduplicates the Name column.
    ''' </summary>
    Private Sub Decoup_btnAddFolder_Click(sender As Object, e As EventArgs) Handles Decoup_btnAddFolder.Click
        Using frm As New FormAjoutDossier
            frm.ShowDialog()
            If frm.Tag IsNot Nothing Then
                Dim folder As String = General.TransformeCStr(frm.Tag, False, True)
                If Not String.IsNullOrEmpty(folder) Then
                    Dim dr As DataRow = tableFoldersDecoupageDuplication.NewRow()
                    dr.Item(0) = folder
                    dr.Item(1) = folder
                    tableFoldersDecoupageDuplication.Rows.Add(dr)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The script picker and path are shown only while running a script is checked.
    ''' </summary>
    Private Sub ModeSimple_chkExecuterScript_CheckedChanged(sender As Object, e As EventArgs) Handles ModeSimple_chkExecuterScript.CheckedChanged
        ModeSimple_sbFichierScript.Visible = ModeSimple_chkExecuterScript.Checked
        ModeSimple_txtCheminCompletScript.Visible = ModeSimple_chkExecuterScript.Checked
    End Sub

    ''' <summary>
    ''' The chosen script path is written at once, before any full save.
    ''' </summary>
    Private Sub ModeSimple_sbFichierScript_Click(sender As Object, e As EventArgs) Handles ModeSimple_sbFichierScript.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            ModeSimple_txtCheminCompletScript.Text = OpenFileDialog1.FileName
            Dim fichier As New FileIni
            fichier.Write(ModeSimple_txtCheminCompletScript.Name, ModeSimple_txtCheminCompletScript.Text)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the simple-mode panel every time. The "ModeSimple" key is written
    ''' immediately, except during loading, where ChargerForm itself sets this box from that key.
    ''' </summary>
    Private Sub ModeSimple_chkModeSimple_CheckedChanged(sender As Object, e As EventArgs) Handles ModeSimple_chkModeSimple.CheckedChanged
        ModeSimple_panel.Visible = ModeSimple_chkModeSimple.Checked
        If Not _isFormLoading Then
            Dim fichier As New FileIni
            fichier.Write("ModeSimple", ModeSimple_chkModeSimple.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Muted during loading. When deletion is chosen the new extension box stays hidden whatever
    ''' the checkbox says, since there is no file left to rename.
    ''' </summary>
    Private Sub divers_cbModifierExtension_CheckedChanged(sender As Object, e As EventArgs) Handles divers_cbModifierExtension.CheckedChanged
        If _isFormLoading Then
            Exit Sub
        End If
        If divers_rbSupprimerFichier.Checked Then
            divers_txtNouvelleExtension.Visible = False
        Else
            divers_txtNouvelleExtension.Visible = divers_cbModifierExtension.Checked
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the move folder: hidden when deleting, otherwise shown with the checkbox.
    ''' </summary>
    Private Sub divers_cbDeplacerDossier_CheckedChanged(sender As Object, e As EventArgs) Handles divers_cbDeplacerDossier.CheckedChanged
        If _isFormLoading Then
            Exit Sub
        End If
        If divers_rbSupprimerFichier.Checked Then
            ' Si je veux supprimer le fichier; tout doit être masqué
            divers_txtNouveauDossier.Visible = False
            divers_sbChangeDossier.Visible = False
        Else
            divers_txtNouveauDossier.Visible = divers_cbDeplacerDossier.Checked
            divers_sbChangeDossier.Visible = divers_cbDeplacerDossier.Checked
        End If
    End Sub

    ''' <summary>
    ''' Only fills the text box; the folder is saved at the next Enregistrer, which refuses to save
    ''' when moving is checked and this box is empty.
    ''' </summary>
    Private Sub divers_sbChangeDossier_Click(sender As Object, e As EventArgs) Handles divers_sbChangeDossier.Click
        Using frm As New FormAjoutDossier
            frm.ShowDialog()
            If frm.Tag IsNot Nothing Then
                Dim folder As String = General.TransformeCStr(frm.Tag, False, True)
                If Not String.IsNullOrEmpty(folder) Then
                    divers_txtNouveauDossier.Text = folder
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Deletion hides every move and rename control. Otherwise each checkbox is shown again, and
    ''' its text box and button follow that checkbox's state.
    ''' </summary>
    Private Sub divers_rbSupprimerFichier_CheckedChanged(sender As Object, e As EventArgs) Handles divers_rbSupprimerFichier.CheckedChanged
        If _isFormLoading Then
            Exit Sub
        End If
        If divers_rbSupprimerFichier.Checked Then
            ' Si je veux supprimer le fichier; tout doit être masqué
            divers_cbDeplacerDossier.Visible = False
            divers_txtNouveauDossier.Visible = False
            divers_sbChangeDossier.Visible = False
            divers_cbModifierExtension.Visible = False
            divers_txtNouvelleExtension.Visible = False
        ElseIf Not divers_rbSupprimerFichier.Checked Then
            divers_cbDeplacerDossier.Visible = True
            If divers_cbDeplacerDossier.Checked Then
                divers_txtNouveauDossier.Visible = True
                divers_sbChangeDossier.Visible = True
            Else
                divers_txtNouveauDossier.Visible = False
                divers_sbChangeDossier.Visible = False
            End If

            divers_cbModifierExtension.Visible = True
            If divers_cbModifierExtension.Checked Then
                divers_txtNouvelleExtension.Visible = True
            Else
                divers_txtNouvelleExtension.Visible = False
            End If
        End If
    End Sub
End Class
