''' <summary>
''' Exposes settings as shared read-only properties. Each getter builds a new FileIni and reads one
''' key with a default, so nothing is cached and every access sees the current stored value. Flags
''' are parsed with CBool or Convert.ToBoolean, which throw on text they cannot read. Some values
''' are stored as Base64 of UTF-8 text: Perso_Actions decodes XML that it deserializes twice, and
''' the two folder lists are split on General.separatorFolders. IdSession is the only value computed
''' once and then kept.
''' </summary>
Public Class Parametres


    Public Class ParametresDivers

#Region "Partie divers"
        Public Class FichierEnDehorsDesReglesPersonnalisees
            ''' <summary>
            ''' The first true flag wins, checked in the order shown; with all keys absent the first
            ''' defaults to "True", so the result is NePasHorodaterNiSupprimerFichier.
            ''' </summary>
            Public Shared ReadOnly Property TypeActionFichierDansAucuneRegle As EnumTypeActionFichierDansAucuneRegle
                Get
                    Dim fileIni As New FileIni
                    Dim optionNePasHorodaterNiSupprimer As Boolean = CBool(fileIni.Read("divers_rbNePasHorodaterNiSupprimer", "True"))
                    Dim optionSupprimerFichier As Boolean = CBool(fileIni.Read("divers_rbSupprimerFichier", "False"))
                    Dim optionHorodaterFichier As Boolean = CBool(fileIni.Read("divers_rbHorodaterFichier", "False"))

                    If optionNePasHorodaterNiSupprimer Then
                        Return EnumTypeActionFichierDansAucuneRegle.NePasHorodaterNiSupprimerFichier
                    ElseIf optionSupprimerFichier Then
                        Return EnumTypeActionFichierDansAucuneRegle.SupprimerFichier
                    ElseIf optionHorodaterFichier Then
                        Return EnumTypeActionFichierDansAucuneRegle.HorodaterFichier
                    End If

                    ' Reached only when all three flags read as False.
                    Return EnumTypeActionFichierDansAucuneRegle.None
                End Get
            End Property
            Public Shared ReadOnly Property IsModifierExtension As Boolean
                Get
                    Dim fileIni As New FileIni
                    Return CBool(fileIni.Read("divers_cbModifierExtension", "False"))
                End Get
            End Property
            Public Shared ReadOnly Property IsDeplacer As Boolean
                Get
                    Dim fileIni As New FileIni
                    Return CBool(fileIni.Read("divers_cbDeplacerDossier", "False"))
                End Get
            End Property
            Public Shared ReadOnly Property NouvelleExtension As String
                Get
                    Dim fileIni As New FileIni
                    Return fileIni.Read("divers_txtNouvelleExtension", "")
                End Get
            End Property
            Public Shared ReadOnly Property NouveauDossier As String
                Get
                    Dim fileIni As New FileIni
                    Return fileIni.Read("divers_txtNouveauDossier", "")
                End Get
            End Property
        End Class
#End Region

    End Class

    Public Enum EnumTypeActionFichierDansAucuneRegle
        None = 0
        SupprimerFichier = 1
        NePasHorodaterNiSupprimerFichier = 2
        HorodaterFichier = 3
    End Enum

    ''' <summary>
    ''' The shared field initializer runs once, when the type is initialised, so every later read
    ''' gets the same value.
    ''' </summary>
    Public Shared IdSession As String = General.GetIdSession()
    ''' <summary>
    ''' Any failure is logged and the list gathered so far is returned, so a bad entry partway
    ''' through yields only the actions before it.
    ''' </summary>
    Public Shared ReadOnly Property Perso_Actions() As List(Of FormAjoutPerso.ElementsFormAjoutPerso)
        Get
            Dim listeActions As New List(Of FormAjoutPerso.ElementsFormAjoutPerso)
            Try
                Dim fileIni As New FileIni
                Dim listeActionsInFileIni As String = fileIni.Read("dtActionsPersonnalisees", "")
                Dim listeActionsXmlStr As String = String.Empty
                ' The stored value must be valid Base64 of UTF-8 XML; otherwise the Catch below
                ' produces an empty list.
                listeActionsXmlStr = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(listeActionsInFileIni))
                Dim listeActionsSelected As DocumentElement = CType(General.DeserializeXMLToObject(listeActionsXmlStr, GetType(DocumentElement)), DocumentElement)
                ' If the document has no dtActionsPersonnalisees array, For Each over Nothing
                ' throws and the Catch returns an empty list.
                For Each actionInDoc In listeActionsSelected.dtActionsPersonnalisees
                    Dim action As FormAjoutPerso.ElementsFormAjoutPerso = CType(General.DeserializeXMLToObject(actionInDoc.InfoPerso, GetType(FormAjoutPerso.ElementsFormAjoutPerso)), FormAjoutPerso.ElementsFormAjoutPerso)
                    listeActions.Add(action)
                Next
            Catch ex As Exception
                General.AddLog("Perso_Actions > Erreur > " & ex.Message & ex.StackTrace, General.EnumLevelLog.[Error])
            End Try
            Return listeActions
        End Get
    End Property
    Public Shared ReadOnly Property IsModeSimpleActive As Boolean
        Get
            Dim fileIni As New FileIni
            ' Defaults to True, so simple mode is on when the key is absent. Convert.ToBoolean
            ' accepts only "True" or "False" text, unlike CBool, which also takes numeric strings.
            Return Convert.ToBoolean(fileIni.Read("ModeSimple", CStr(True)))
        End Get
    End Property
    Public Shared ReadOnly Property ModeSimple_ExecuterScript As Boolean
        Get
            Dim fileIni As New FileIni
            Return Convert.ToBoolean(fileIni.Read("ModeSimple_chkExecuterScript", "False"))
        End Get
    End Property
    Public Shared ReadOnly Property ModeSimple_txtCheminCompletScript As String
        Get
            Dim fileIni As New FileIni
            Return fileIni.Read("ModeSimple_txtCheminCompletScript", "")
        End Get
    End Property
    Public Shared ReadOnly Property Decoup_DecouperLesFichiers As Boolean
        Get
            Dim fileIni As New FileIni
            Return Convert.ToBoolean(fileIni.Read("Decoup_chkDecouperLesFichiers", "False"))
        End Get
    End Property
    Public Shared ReadOnly Property Decoup_ModifierExtensionFichier As Boolean
        Get
            Dim fileIni As New FileIni
            Return CBool(fileIni.Read("Decoup_chkModifierExtensionFichiersDecoupes", "False"))
        End Get
    End Property
    Public Shared ReadOnly Property Decoup_ConserverFichierOrigine As Boolean
        Get
            Dim fileIni As New FileIni
            Return CBool(fileIni.Read("Decoup_ConserverFichierOrigine", "False"))
        End Get
    End Property
    ''' <summary>
    ''' An empty string when the key is absent.
    ''' </summary>
    Public Shared ReadOnly Property Decoup_ExtensionFichierDecoupe As String
        Get
            Dim fileIni As New FileIni
            Return fileIni.Read("Decoup_txtExtension", "")
        End Get
    End Property
    Public Shared ReadOnly Property Dupli_ConserverFichierOrigine As Boolean
        Get
            Dim fileIni As New FileIni
            Return CBool(fileIni.Read("Dupli_chkConserverFichierOrigine", "False"))
        End Get
    End Property
    Public Shared ReadOnly Property Dupli_ModifierExtension As Boolean
        Get
            Dim fileIni As New FileIni
            Return CBool(fileIni.Read("Dupli_chkModifierExtension", "False"))
        End Get
    End Property

    Public Shared ReadOnly Property Dupli_ExtensionFichier As String
        Get
            Dim fileIni As New FileIni
            Return fileIni.Read("Dupli_txtExtension", "")
        End Get
    End Property
    Public Shared ReadOnly Property Dupli_DupliquerLesFichiers As Boolean
        Get
            Dim fileIni As New FileIni
            Return CBool(fileIni.Read("Dupli_chkDupliquer", "False"))
        End Get
    End Property
    ''' <summary>
    ''' Invalid Base64 is ignored and gives an empty list. Without RemoveEmptyEntries, adjacent or
    ''' trailing separators keep empty entries, which Main passes on to Directory.GetFiles.
    ''' </summary>
    Public Shared ReadOnly Property ScanFolder_Dossiers As List(Of String)
        Get
            Dim fileIni As New FileIni
            Dim listeDossiers As New List(Of String)
            Dim listeDossiersInFileIni As String = fileIni.Read("ScanFolder_lbListeDossiers", "")
            Dim listeDossiersString As String = String.Empty
            If Not String.IsNullOrEmpty(listeDossiersInFileIni) Then
                Try
                    listeDossiersString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(listeDossiersInFileIni))
                Catch

                End Try
            End If
            If Not String.IsNullOrEmpty(listeDossiersString) Then
                ' CChar keeps only the first character of separatorFolders as the split character.
                For Each dossier In listeDossiersString.Split(CChar(General.separatorFolders))
                    listeDossiers.Add(dossier)
                Next
            End If
            Return listeDossiers
        End Get
    End Property
    ''' <summary>
    ''' Same decoding and splitting as ScanFolder_Dossiers, read from a different key.
    ''' </summary>
    Public Shared ReadOnly Property ModeSimple_listBoxFolders As List(Of String)
        Get
            Dim fileIni As New FileIni
            Dim listeDossiers As String = fileIni.Read("ModeSimple_listBoxFolders", "")
            Dim listeDossiersString As String = String.Empty
            If Not String.IsNullOrEmpty(listeDossiers) Then
                Try
                    listeDossiersString = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(listeDossiers))
                Catch

                End Try
            End If
            Dim listeDossiersList As New List(Of String)
            If Not String.IsNullOrEmpty(listeDossiersString) Then
                For Each dossier In listeDossiersString.Split(CChar(General.separatorFolders))
                    listeDossiersList.Add(dossier)
                Next
            End If
            Return listeDossiersList
        End Get
    End Property
    Public Shared ReadOnly Property ScanFolder_txtSuffixeFichiersDecoupes As String
        Get
            Dim fileIni As New FileIni
            ' Compared case-insensitively with file names without extension; an empty value
            ' leaves no name out.
            Return fileIni.Read("ScanFolder_txtSuffixeFichiersDecoupes", "")
        End Get
    End Property
    Public Shared ReadOnly Property ScanFolder_txtExtensionToScan As String
        Get
            Dim fileIni As New FileIni
            ' Used by Main as the wildcard search pattern for Directory.GetFiles, such as "*.txt".
            Return fileIni.Read("ScanFolder_txtExtensionToScan", "")
        End Get
    End Property

End Class
