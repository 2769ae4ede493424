' Program entry point. It configures logging when log4net.config sits beside the executable, hides
' the console on Windows, and logs every argument. With no arguments it opens Form1. Otherwise
' args(0) drives the run: "f" scans the configured folders recursively and replaces args(0) with a
' pipe-joined file list, and any other value is read as such a list. Each file is handed to
' General.ExecuterActionsModeService in its own Try, so one failure does not stop the others.
' Arguments after the first are only logged.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Public Class Program
    Private Declare Function GetConsoleWindow Lib "kernel32.dll" () As IntPtr
    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Int32) As Boolean

    Private Const SW_HIDE As Int32 = 0
    Private Const SW_SHOW As Int32 = 5

    Public Shared rnd As New Random
    <STAThread>
    Public Shared Sub Main(args As String())
        Try
            Dim log4netConfigFile As String = Path.Combine(Application.StartupPath, "log4net.config")
            If File.Exists(log4netConfigFile) Then
                MyLog.Configure(Path.Combine(Application.StartupPath, "log4net.config"), "TURBO", "ScriptPostTeletrans", "")
            End If
            ' GetConsoleWindow returns IntPtr.Zero when there is no console window, and then
            ' nothing is hidden.
            ' kernel32/user32 exist only on Windows.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Dim WindowToHide As IntPtr = GetConsoleWindow()
                ' SW_HIDE (0) hides the window without closing the console.
                ShowWindow(WindowToHide, SW_HIDE)
            End If

            General.AddLigneLog()
            General.AddLog("Début du script", General.EnumLevelLog.Info)

            If args Is Nothing Then General.AddLog("args vaut nothing", General.EnumLevelLog.Info)
            If args.Length = 0 Then General.AddLog("Aucun argument trouvé", General.EnumLevelLog.Info)
            If args IsNot Nothing Then
                For p = 0 To args.Length - 1
                    General.AddLog("Argument n°" & CStr(p + 1) & " : " & args(p), General.EnumLevelLog.Info)
                Next
            End If

            ' Without arguments the settings form is shown modally; Using disposes it before the
            ' run ends here.
            If args Is Nothing OrElse args.Length = 0 Then
                General.AddLog("Ouverture de la fenêtre de paramétrage", General.EnumLevelLog.Info)
                Using frm As New Form1
                    frm.ShowDialog()
                End Using
                General.AddLog("Fin du script", General.EnumLevelLog.Info)
                General.AddLigneLog()
                Return
            End If

            Try
                Dim listeDossiers As New List(Of String)
                If args IsNot Nothing AndAlso args.Length > 0 Then

                    ' Only "f" or "F" exactly triggers the folder scan.
                    If args(0).ToLower.Equals("f") Then
                        Dim listeFichiersArgATraiter As New List(Of String)
                        General.AddLog("Lancement du script avec analyse des dossiers", General.EnumLevelLog.Info)
                        'Récup des dossiers paramétrés
                        listeDossiers = Parametres.ScanFolder_Dossiers
                        General.AddLog("Dossiers paramétrés = " & String.Join(",", listeDossiers.ToArray), General.EnumLevelLog.Info)
                        'Scan de chaque dossier
                        For Each dossier In listeDossiers
                            ' An empty suffix setting skips no file. An empty folder entry makes
                            ' GetFiles throw, which ends the whole run through the outer Catch.
                            General.AddLog("Analyse du dossier " & dossier, General.EnumLevelLog.Info)
                            'Récup de tous les fichiers du dossier + sous dossiers qui correspondent à l'extension renseignée
                            For Each fichier In System.IO.Directory.GetFiles(dossier, Parametres.ScanFolder_txtExtensionToScan, SearchOption.AllDirectories)
                                'Verif si le fichier ne se termine pas déjà par le suffixe des fichiers découpés

                                If Parametres.ScanFolder_txtSuffixeFichiersDecoupes <> "" AndAlso Path.GetFileNameWithoutExtension(fichier).ToLower.EndsWith(Parametres.ScanFolder_txtSuffixeFichiersDecoupes.ToLower) Then
                                    General.AddLog("Le fichier " & Path.GetFileName(fichier) & " se termine par " & Parametres.ScanFolder_txtSuffixeFichiersDecoupes & ", il ne sera donc pas traité", General.EnumLevelLog.Info)
                                Else
                                    'On ajoute dans la collection 
                                    General.AddLog("Ajout du fichier " & fichier & " dans la liste des fichiers à traiter", General.EnumLevelLog.Info)
                                    listeFichiersArgATraiter.Add(fichier)


                                End If
                            Next

                        Next
                        ' If no file is found this is "", which the Split below turns into no entry.
                        Dim listeFichiersConcatenesDansLeMemeArgumentEnTantQueString As String = String.Join("|", listeFichiersArgATraiter.ToArray)
                        General.AddLog("Fichiers à traiter = " & listeFichiersConcatenesDansLeMemeArgumentEnTantQueString, General.EnumLevelLog.Info)
                        ' Writing the list back into args(0) lets both modes share the processing
                        ' loop below.
                        args(0) = listeFichiersConcatenesDansLeMemeArgumentEnTantQueString
                    End If


                    Dim fichiers As String = args(0)
                    General.AddLog("Argument = " & fichiers, General.EnumLevelLog.Info)

                    ' Empty pieces are dropped, so "a.txt||b.txt" gives two files and an empty
                    ' string gives none.
                    For Each fichier In fichiers.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
                        General.AddLog("Traitement du fichier " & fichier & " ...", General.EnumLevelLog.Info)

                        ' Per-file Try: an error is logged for that file only, and Finally always
                        ' writes the end line and separator.
                        Try
                            'Traitement classique en fonction des paramétrages utilisateurs (celui qui créer les règles)
                            General.ExecuterActionsModeService(fichier)
                        Catch ex As Exception
                            General.AddLog("Erreur bloquante pour le fichier " & fichier & " :  " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
                        Finally
                            General.AddLog("Fin du traitement du fichier " & fichier, General.EnumLevelLog.Info)
                            General.AddLigneLog()
                        End Try
                    Next
                End If


            Catch ex As Exception
                ' Catches errors outside the per-file loop, such as a failed folder scan, which
                ' ends the rest of the run.
                General.AddLog("Erreur bloquante : " & ex.Message & ex.StackTrace, General.EnumLevelLog.Error)
            Finally
                General.AddLog("Fin du script", General.EnumLevelLog.Info)
                General.AddLigneLog()
            End Try
        Catch ex1 As Exception
            ' Last resort when even logging fails; a message box still appears although the
            ' console is hidden.
            MsgBox("Erreur : " & ex1.Message & ex1.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' ByRef lets a Nothing dictionary be replaced so that the caller gets the new instance; lines
    ''' are grouped per file name in the order they were added.
    ''' </summary>
    Private Shared Sub AddToDictionary(ByRef dicFichiers As Dictionary(Of String, List(Of String)), nomfichier As String, ligne As String)

        If dicFichiers Is Nothing Then dicFichiers = New Dictionary(Of String, List(Of String))
        If Not dicFichiers.ContainsKey(nomfichier) Then dicFichiers.Add(nomfichier, New List(Of String))
        dicFichiers(nomfichier).Add(ligne)

    End Sub
    ''' <summary>
    ''' Registers every prefix in scope on the first element, including the built-in xml prefix;
    ''' namespaces declared only on deeper elements are not added.
    ''' </summary>
    Public Shared Function GetNameSpaceManager(xDoc As XmlDocument) As XmlNamespaceManager
        Dim xName As New XmlNamespaceManager(xDoc.NameTable)
        Dim xNav As XPathNavigator

        xNav = xDoc.CreateNavigator

        xNav.MoveToFollowing(XPathNodeType.Element)
        Dim xScope As IDictionary(Of String, String) = xNav.GetNamespacesInScope(XmlNamespaceScope.All)

        For Each KVP As KeyValuePair(Of String, String) In xScope
            ' A default namespace arrives with the key "", which XPath does not apply to
            ' unprefixed names.
            xName.AddNamespace(KVP.Key, KVP.Value)
        Next

        Return xName
    End Function

End Class
