Imports ScriptPostTeletran.FormAjoutPerso
Imports ScriptPostTeletran.FormParcoursFichier
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath

''' <summary>
''' Entry point and shared helpers for one received file. Custom rules come first, then simple mode,
''' which runs a script or splits and duplicates. Every step is logged under the session id.
''' </summary>
Public Module General
    Public separatorFolders As String = "|"

    Public CheminCompletFichierLog As String = Path.Combine(Application.StartupPath, "log", "logScriptPostTeletrans.txt")

#Region "Enum"
    ''' <summary>
    ''' Levels passed to AddLog.
    ''' </summary>
    Public Enum EnumLevelLog
        None = 0
        Debug = 1
        Info = 2
        Warn = 3
        [Error] = 4
        Fatal = 5
    End Enum
#End Region


    ''' <summary>
    ''' Order matters: custom rules, then the simple-mode switch, then either the script or
    ''' splitting followed by duplication.
    ''' </summary>
    Public Sub ExecuterActionsModeService(CheminCompletFichierDepart As String)
        Try
            AddLigneLog()
            AddLog("")
            AddLog("")
            AddLog($"           TRAITEMENT FICHIER {CheminCompletFichierDepart}")
            AddLog("")
            AddLog("")


            If (Not File.Exists(CheminCompletFichierDepart)) Then
                Throw New Exception("ERR_FICHIER_INTROUVABLE " & CheminCompletFichierDepart)
            End If

            Dim err As String = String.Empty
            Dim isActionPersonnaliseeExistante As Boolean = False

            ' TRAITEMENT PERSONNALISE EN PRIORITE
            TraitementPartiePersonnalisee(CheminCompletFichierDepart, err, isActionPersonnaliseeExistante)

            ' This returns whenever the flag is still True after the custom part, even if no
            ' custom rule matched. By then the handling for files outside every rule has already
            ' run, and simple mode is skipped.
            If isActionPersonnaliseeExistante Then
                If (Not String.IsNullOrEmpty(err)) Then
                    Throw New Exception("Erreur lors du traitement personnalisé : " & err)
                End If
                AddLog("Traitement personnalisé terminé")
                Exit Sub
            End If

            ' SI LE MODE SIMPLE EST NON ACTIF
            If (Not Parametres.IsModeSimpleActive) Then
                AddLog("Mode simple désactivé")
                Exit Sub
            End If

            AddLog("Mode simple activé")

            ' SI ON A PARAMETRE L'EXECUTION D'UN SCRIPT DANS CE MODE
            If Parametres.ModeSimple_ExecuterScript = True Then
                ' on exécute le script paramétré

                AddLog("Mode simple - Exécution script")

                Dim strCheminScript As String = Parametres.ModeSimple_txtCheminCompletScript
                If (String.IsNullOrEmpty(strCheminScript)) Then
                    AddLog("ERREUR : Fichier de script non renseigné", EnumLevelLog.Error)
                    Exit Sub
                End If

                AddLog($"Chemin Script = {strCheminScript}")

                If Not File.Exists(strCheminScript) Then
                    AddLog($"ERREUR : Fichier de script {strCheminScript} introuvable", EnumLevelLog.Error)
                    Exit Sub
                End If

                ' A configured script replaces splitting and duplication entirely.
                LancerProcessus(strCheminScript, CheminCompletFichierDepart)
                Exit Sub

            End If

            ' Splitting runs first and may delete the original, so duplication gets the received
            ' bytes read here, before it.
            Dim contenuRecu As Byte() = If(Parametres.Dupli_DupliquerLesFichiers, File.ReadAllBytes(CheminCompletFichierDepart), Nothing)
            If (Parametres.Decoup_DecouperLesFichiers) Then
                AddLog("Action basique paramétrée : Découpage")
                ' au moins quel qu'il soit : CODA, extraits CFONB, extraits XML => Découpage
                TraitementPartieDecoupage(CheminCompletFichierDepart, err)
            End If

            ' A splitting error stops here, so duplication does not run.
            If (Not String.IsNullOrEmpty(err)) Then
                Throw New Exception("Erreur lors de l'action basique de découpage : " & err)
            End If

            If (Parametres.Dupli_DupliquerLesFichiers) Then
                AddLog("Action basique paramétrée : Duplication")
                TraitementPartieDuplication(CheminCompletFichierDepart, contenuRecu, err)
            End If

            If (Not String.IsNullOrEmpty(err)) Then
                Throw New Exception("Erreur lors de l'action basique de duplication : " & err)
            End If


        Catch ex As Exception
            ' Errors end here and are only logged; the caller is never told the file failed.
            AddLog("Erreur lors de l'exécution du script : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        Finally

            AddLog("Fin du script")

            AddLigneLog()
        End Try
    End Sub

    Private Sub LancerProcessus(strCheminScript As String, cheminCompletFichierDepart As String)
        Try

            AddLog("Lancement Script")
            Dim myProcess As Process = New Process()
            ' .NET requires UseShellExecute to be False for RedirectStandardOutput to work.
            myProcess.StartInfo = New ProcessStartInfo() With {
                        .FileName = strCheminScript,
                        .Arguments = $"""{cheminCompletFichierDepart}""", ' les guillemets permettent de gérer le chemin dans le terminal
                        .UseShellExecute = False,
                        .RedirectStandardOutput = True,
                        .CreateNoWindow = True
            }
            myProcess.Start()

            ' on traite les logs produits par le terminal :
            Dim sReturn As String
            ' The loop ends when the script closes its output, not when it exits. Its exit code is
            ' not read, and standard error is not captured, so it never reaches the log.
            While Not myProcess.StandardOutput.EndOfStream
                sReturn = myProcess.StandardOutput.ReadLine()

                AddLog(sReturn)
            End While
        Catch ex As Exception
            AddLog("================ ERR LancerProcessus ================", EnumLevelLog.Error)
            AddLog($"strCheminScript = {strCheminScript}", EnumLevelLog.Error)
            AddLog($"cheminCompletFichierDepart = {cheminCompletFichierDepart}", EnumLevelLog.Error)
            AddLog($"Erreur > {ex.Message} {ex.StackTrace}", EnumLevelLog.Error)
            AddLog("=====================================================", EnumLevelLog.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Permet d'afficher dans la console le début d'un traitement sous forme de séparateur avec "-"
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddLigneLog()
        AddLog("------------------------------------------------------------------")
    End Sub

    ''' <summary>
    ''' Permet d'afficher des logs l'évènement se produisant
    ''' </summary>
    ''' <param name="Content">Texte que l'on souhaite ajouter</param>
    ''' <param name="Level">Niveau de log</param>
    ''' <remarks></remarks>
    Public Sub AddLog(Content As String, Optional Level As EnumLevelLog = EnumLevelLog.Info)
        Try
            ' Every line is prefixed with the session id, so interleaved runs in the shared log
            ' can be told apart.
            Dim strContent As String = $"[{Parametres.IdSession}] {Content}"

            ' None has no branch, so a message at that level is never written. Any logging
            ' exception is swallowed, so logging never interrupts processing.
            Select Case Level
                Case EnumLevelLog.Debug
                    MyLog.Debug(strContent)
                Case EnumLevelLog.Info
                    MyLog.Info(strContent)
                Case EnumLevelLog.Warn
                    MyLog.Warning(strContent)
                Case EnumLevelLog.Error
                    MyLog.Error(strContent)
                Case EnumLevelLog.Fatal
                    MyLog.Fatal(strContent)
            End Select

        Catch
        End Try
    End Sub


    Public Sub EnableDisableTab(page As TabPage, enable As Boolean)
    End Sub

    ''' <summary>
    ''' Permet de générer un ID de session
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIdSession() As String
        ' Five digits drawn from Program.rnd. Leading zeros are kept because the id is a string,
        ' and only 100000 ids exist, so two sessions can share one. An empty string comes back on
        ' failure.
        Try
            ' Code : caractères possibles pour notre REF aléatoire
            ' REF : code retourné
            Dim Code As String = "0123456789",
                             ID(4) As Char ' ID contient 5 Chiffres 

            For i As Integer = 0 To ID.Length - 1
                ID(i) = Code(Program.rnd.Next(Code.Length))
            Next
            Dim REF As String = New String(ID)
            Return REF
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Permet de récupérer le numéro de compte en fonction du type de fichier
    ''' </summary>
    ''' <param name="ligneEnCours"></param>
    ''' <returns>Retourne le numéro de compte</returns>
    ''' <remarks></remarks>
    Public Function GetNumeroCompte(ligneEnCours As String)
        Try
            ' Only lines starting with 31, 34 or 39 take the branch below; every other line uses
            ' the short layout in the Else branch. A Nothing line throws on StartsWith and ends in
            ' the Catch, which returns Nothing.
            If (Not (Not ligneEnCours.StartsWith("31") AndAlso Not ligneEnCours.StartsWith("34")) OrElse ligneEnCours.StartsWith("39")) Then
                Dim NumCompte As String = ""
                ' Mid is 1-based and concatenates a 5-, a 5- and an 11-character field into a
                ' 21-character key. Mid returns a shorter or empty string when the line ends
                ' early, instead of throwing.
                NumCompte = Mid(ligneEnCours, 22, 5) + Mid(ligneEnCours, 27, 5) + Mid(ligneEnCours, 32, 11)
                If Trim(NumCompte).Equals("") Then
                    ' When the first three fields are all blank, the same 5+5+11 layout is read
                    ' again from position 78. A line shorter than 78 characters then yields an
                    ' empty key, which callers treat as "no account".
                    NumCompte = Mid(ligneEnCours, 78, 5) + Mid(ligneEnCours, 83, 5) + Mid(ligneEnCours, 88, 11)
                End If
                Return NumCompte
            Else
                ' Takes characters 3-7, 12-16 and 22-32, which also gives a 21-character key. Only
                ' a line shorter than 3 characters returns an empty string.
                Return Mid(ligneEnCours, 3, 5) + Mid(ligneEnCours, 12, 5) + Mid(ligneEnCours, 22, 11)
            End If
        Catch ex As Exception
            AddLog($"Erreur lors de la récupération du numéro de compte : {ex.Message}{ex.StackTrace}", EnumLevelLog.Error)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Permet de savoir si c'est un XML
    ''' </summary>
    ''' <param name="StrPathFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isXML(StrPathFile As String) As Boolean

        Try
            ' Only the first 10 characters are read, so "<?xml" must begin within the first six of
            ' them. StreamReader detects and skips a BOM, so a BOM-prefixed file still matches.
            ' The array holds 11 slots; the last stays a null character.
            Dim MyStreamReader As StreamReader = New StreamReader(StrPathFile)
            Dim tchar(10) As Char
            Dim AllText As String = ""

            ' Lecture partielle : 10 caractères, pas nécessaire de tout lire pour savoir si le fichier commence par 'xml'
            MyStreamReader.ReadBlock(tchar, 0, 10)
            MyStreamReader.Close()

            For I As Integer = 0 To tchar.Length - 1
                AllText += tchar(I)
            Next

            ' Any read failure returns False, so an unreadable file is handled as CFONB by every
            ' caller.
            If InStr(AllText, "<?xml") <> 0 Then isXML = True Else isXML = False
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lines of a file read byte for byte in code page 1252, a BOM included, as StreamToString
    ''' reads a stream; the final line break gives no empty last line.
    ''' </summary>
    Private Function LignesOctetPourOctet(FileName As String) As String()
        Return Regex.Split(Encoding.GetEncoding(1252).GetString(File.ReadAllBytes(FileName)).TrimEnd(ControlChars.Cr, ControlChars.Lf), "\r?\n|\r")
    End Function

    ''' <summary>
    ''' Permet de transformer un stream en chaine de caractère
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    Public Function StreamToString(s As Stream)
        Try
            s.Position = 0
            ' Decodes as code page 1252 whatever encoding the XML declares, a BOM included, so a
            ' code page 1252 writer gives back the saved bytes. Disposing the reader also closes s.
            Using sr As StreamReader = New StreamReader(s, Encoding.GetEncoding(1252), False)
                Return sr.ReadToEnd()
            End Using
        Catch ex As Exception
            AddLog("StreamToString > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Procède au découpage des fichiers imputés selon les réglages effectués
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="err"></param>
    Private Sub TraitementPartieDecoupage(FileName As String, ByRef err As String)

        Try
            If (Parametres.Decoup_DecouperLesFichiers = False) Then
                AddLog("Découpage non activé")
                Exit Sub
            End If

            Dim str_ext As String = System.IO.Path.GetExtension(FileName)
            Dim ExtensionFichierDecoupe As String = ".EXT"
            ' Defaults to ".EXT"; only an ".IMP" input keeps ".IMP", compared case-insensitively.
            If str_ext.Equals(".IMP", StringComparison.CurrentCultureIgnoreCase) Then ExtensionFichierDecoupe = ".IMP"

            ' Modif #48 pour changement d'extension de fichier en sortie de découpage
            Dim StrExtensionDecoupe = ExtensionFichierDecoupe
            ' Example: a custom value "txt" becomes ".TXT". An empty value falls back to the
            ' default.
            If (Parametres.Decoup_ModifierExtensionFichier = True) Then
                StrExtensionDecoupe = Parametres.Decoup_ExtensionFichierDecoupe
                If (String.IsNullOrEmpty(StrExtensionDecoupe)) Then StrExtensionDecoupe = ExtensionFichierDecoupe
                If (Not StrExtensionDecoupe.StartsWith(".")) Then StrExtensionDecoupe = "." & StrExtensionDecoupe
                StrExtensionDecoupe = StrExtensionDecoupe.ToUpper()
            End If

            AddLog("Extension du fichier découpé = '" & StrExtensionDecoupe & "'")

            If Not File.Exists(FileName) Then Throw New Exception("Le fichier " & FileName & " n'existe pas")

            ' Other extensions leave before anything is read, and the original is kept.
            If (Not str_ext.Equals(".EXT", StringComparison.CurrentCultureIgnoreCase) AndAlso Not str_ext.Equals(".IMP", StringComparison.CurrentCultureIgnoreCase)) Then
                AddLog("Le fichier n'est pas d'extension .EXT ou .IMP, il ne sera donc pas découpé")
                Exit Sub
            End If

            ' Key: full output path. Value: that file's lines in input order.
            Dim dicFichiers As New Dictionary(Of String, List(Of String))
            If isXML(FileName) Then
                DecoupageXml(FileName, dicFichiers, StrExtensionDecoupe)
            Else
                DecoupageCFONB(FileName, dicFichiers, StrExtensionDecoupe)
            End If

            Dim s As String = If((dicFichiers.Count > 1), "s", "")
            AddLog(dicFichiers.Keys.Count & " fichier" & s & " à découper, découpage en cours ...")

            Dim listBoxFolders As List(Of String) = Parametres.ModeSimple_listBoxFolders
            ' Without folders, outputs go to the paths in the keys, next to the input. With
            ' folders, each folder gets every output under the same file name, and none is written
            ' next to the input.
            If (listBoxFolders Is Nothing OrElse listBoxFolders.Count = 0) Then

                ' ON CREE LES FICHIERS EN DUR

                For Each fichier As KeyValuePair(Of String, List(Of String)) In dicFichiers
                    Dim FichierDecoupe As String = fichier.Key
                    Dim listeLignes As List(Of String) = fichier.Value

                    ' An output whose old copy cannot be deleted is skipped; the other outputs are
                    ' still written.
                    If (File.Exists(FichierDecoupe)) Then
                        Try
                            AddLog("Le fichier " & FichierDecoupe & " existe déjà, tentative de suppression ...")
                            File.Delete(FichierDecoupe)
                        Catch ex As Exception
                            AddLog("Erreur lors de la suppression du fichier " & FichierDecoupe & " : " & ex.Message)
                            Continue For
                        End Try
                    End If

                    AddLog("Création du fichier " & FichierDecoupe & " ...")
                    Using sw As New StreamWriter(FichierDecoupe, False, Encoding.GetEncoding(1252))
                        For Each ligne As String In listeLignes
                            sw.WriteLine(ligne)
                        Next
                    End Using
                    AddLog("Création du fichier " & FichierDecoupe & " terminée")
                Next

            Else

                ' ON CREE LES FICHIERS SUR LES DOSSIERS RENSEIGNES

                For Each chemin As String In Parametres.ModeSimple_listBoxFolders
                    AddLog("Passage au dossier de destination " & chemin & " ...")

                    For Each fichier As KeyValuePair(Of String, List(Of String)) In dicFichiers

                        AddLog("Passage au fichier " & Path.GetFileName(fichier.Key) & " ...")

                        Dim cheminFichierDecoupe As String = Path.Combine(chemin, Path.GetFileName(fichier.Key))

                        Try
                            AddLog("Duplication du fichier découpé ...")

                            ' A CFONB text is written in UTF-8 without BOM, not code page 1252 as
                            ' in the branch without folders; an XML text, held byte for byte as
                            ' code page 1252, goes back in code page 1252. An existing file is
                            ' overwritten.
                            Using sw As New StreamWriter(cheminFichierDecoupe, False, If(isXML(FileName), Encoding.GetEncoding(1252), New UTF8Encoding(False)))
                                For Each ligne As String In fichier.Value
                                    sw.WriteLine(ligne)
                                Next
                            End Using

                            AddLog("Duplication du fichier découpé terminée avec succès")

                        Catch ex As Exception
                            AddLog("Erreur lors de la duplication du fichier découpé " & Path.GetFileName(fichier.Key) & " dans le dossier " & chemin & " : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                        End Try
                    Next
                Next

            End If

            ' CONSERVER OU SUPPRIMER LE FICHIER IMPUTE
            ' (an output written under the input's own name, e.g. a one-statement XML, is not deleted)
            If (Parametres.Decoup_ConserverFichierOrigine = False) AndAlso Not dicFichiers.ContainsKey(FileName) Then
                ' The original is removed after all outputs have been attempted, even if some
                ' writes failed, since those failures are only logged.
                Try
                    AddLog("Suppression du fichier d'origine " & FileName & " ...")
                    File.Delete(FileName)
                    AddLog("Fichier d'origine " & FileName & " correctement supprimé")
                Catch ex As Exception
                    AddLog("Erreur lors de la suppression du fichier d'origine : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                End Try
            End If

        Catch ex As Exception
            AddLog("TraitementPartieDecoupage > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            err = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Procède à la duplication des fichiers imputés selon les réglages effectués
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="err"></param>
    Private Sub TraitementPartieDuplication(FileName As String, contenu As Byte(), ByRef err As String)

        Try
            If (Parametres.Dupli_DupliquerLesFichiers = False) Then
                AddLog("Duplication non activée")
                Exit Sub
            End If

            Dim ExtensionFichierDuplique As String = ".EXT"

            ' Modif #66 : possibilité de changer l'extension sur la duplication des fichiers
            Dim StrExtensionDupli = ExtensionFichierDuplique
            If (Parametres.Dupli_ModifierExtension = True) Then
                StrExtensionDupli = Parametres.Dupli_ExtensionFichier
                If (String.IsNullOrEmpty(StrExtensionDupli)) Then StrExtensionDupli = ExtensionFichierDuplique
                If (Not StrExtensionDupli.StartsWith(".")) Then StrExtensionDupli = "." & StrExtensionDupli
                StrExtensionDupli = StrExtensionDupli.ToUpper()
            End If

            AddLog("Extension du fichier dupliqué = '" & StrExtensionDupli & "'")

            ' The caller read the file once, before splitting, so every folder receives identical
            ' bytes. The content is copied as is, with no re-encoding.

            ' With no folder list set, this loop throws and the failure comes back through err;
            ' with an empty list nothing is written.
            For Each PathFolder As String In Parametres.ModeSimple_listBoxFolders

                ' Example: "RELEVE.IMP" becomes "RELEVE.EXT" in each folder unless a custom
                ' extension is set. An existing file of that name is overwritten.
                Dim FileDupli As String = IO.Path.Combine(PathFolder, IO.Path.GetFileNameWithoutExtension(FileName) & StrExtensionDupli)

                AddLog("Duplication dans le dossier " & PathFolder & " ...")

                Try
                    System.IO.File.WriteAllBytes(FileDupli, contenu)
                    AddLog("Duplication terminée avec succès")
                Catch ex As Exception
                    AddLog("Erreur lors de la duplication du fichier " & FileName & " dans le dossier " & System.IO.Path.GetDirectoryName(FileDupli) & " : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                End Try
            Next

        Catch ex As Exception
            AddLog("TraitementPartieDuplication > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            err = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Permet d'ajouter une ligne dans un dictionnaire
    ''' </summary>
    ''' <param name="dicFichiers"></param>
    ''' <param name="nomfichier"></param>
    ''' <param name="ligne"></param>
    Private Sub AddToDictionary(ByRef dicFichiers As Dictionary(Of String, List(Of String)), nomfichier As String, ligne As String)
        ' Keys use the default ordinal, case-sensitive comparison. Two paths differing only by
        ' case become separate entries, although Windows treats them as one file.
        If (dicFichiers Is Nothing) Then dicFichiers = New Dictionary(Of String, List(Of String))
        If (Not dicFichiers.ContainsKey(nomfichier)) Then
            dicFichiers.Add(nomfichier, New List(Of String))
        End If
        dicFichiers(nomfichier).Add(ligne)
    End Sub

    ''' <summary>
    ''' Procède au découpage en extraits des fichiers CODA
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="dicFichiers">Dictionnaire de fichiers : Dictionary(Of CHEMIN_COMPLET_NOUVEAU_FICHIER, Liste de lignes de chaque fichier)</param>
    ''' <param name="ExtensionFichierDecoupe">Extension du nouveau fichier (exemple '.EXT' ou '.IMP')</param>
    ''' <remarks>Procède au découpage en extraits en tout début de script</remarks>
    Private Sub DecoupageCODA(FileName As String, ByRef dicFichiers As Dictionary(Of String, List(Of String)), ExtensionFichierDecoupe As String, Optional NomFichierSansExtensionPP As String = "")
        Try
            Dim strNomFichierSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
            If Not String.IsNullOrEmpty(NomFichierSansExtensionPP) Then
                strNomFichierSansExtension = NomFichierSansExtensionPP
            End If

            Dim lines() As String = File.ReadAllLines(FileName)

            ' This replaces the caller's dictionary through ByRef; earlier entries are discarded.
            dicFichiers = New Dictionary(Of String, List(Of String))

            Dim listLignesNouveauFichier As List(Of String) = New List(Of String)
            Dim num_fichier_decoupe As Integer = 1

            For i As Integer = 0 To lines.Length - 1
                Dim type_enreg As String = String.Empty
                If (Not String.IsNullOrEmpty(lines(i))) AndAlso (lines(i).Length > 2) Then
                    type_enreg = lines(i).Substring(0, 2) 'récuperer les deux premiers CARA
                End If

                ' Example: part 7 gives "_007". Padding does not truncate, so part 1000 gives
                ' "_1000".
                Dim strNumero As String = num_fichier_decoupe.ToString.PadLeft(3, "0"c)
                Dim cheminFichierDecoupe As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(FileName), strNomFichierSansExtension & "_" & strNumero & ExtensionFichierDecoupe)

                AddToDictionary(dicFichiers, cheminFichierDecoupe, lines(i))

                ' A record whose first two characters are "9 " closes the current part. That line
                ' stays in the current file, and the next line starts a new number. A line must be
                ' longer than two characters to be typed, so a bare "9 " does not close a part.
                ' Lines after the last closing record form one more part.
                If (type_enreg = "9 ") Then
                    num_fichier_decoupe += 1
                End If
            Next
        Catch ex As Exception
            AddLog("DecoupageCFONB > Erreur > " & ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Procède au découpage en extraits des fichiers CFONB
    ''' </summary>
    ''' <param name="FileName">Chemin complet du fichier à traiter</param>
    ''' <param name="dicFichiers">Dictionnaire de fichiers : Dictionary(Of CHEMIN_COMPLET_NOUVEAU_FICHIER, Liste de lignes de chaque fichier)</param>
    ''' <param name="ExtensionFichierDecoupe">Extension du nouveau fichier (exemple '.EXT' ou '.IMP')</param>
    ''' <param name="NomFichierSansExtensionPP">Optionnel : nom du fichier sans extension pour la partie personnalisée (cas d'un fichier renommé dans la partie personnalisée avant le découpage et la duplication)</param>
    Private Sub DecoupageCFONB(FileName As String, ByRef dicFichiers As Dictionary(Of String, List(Of String)), ExtensionFichierDecoupe As String, Optional NomFichierSansExtensionPP As String = "")

        Try
            Dim strNomFichierSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
            If Not String.IsNullOrEmpty(NomFichierSansExtensionPP) Then
                strNomFichierSansExtension = NomFichierSansExtensionPP
            End If

            Dim lines() As String = File.ReadAllLines(FileName)

            dicFichiers = New Dictionary(Of String, List(Of String))

            Dim strNumeroCompte = String.Empty

            For i As Integer = 0 To lines.Length - 1

                Dim type_enreg As String = String.Empty

                If (Not String.IsNullOrEmpty(lines(i))) AndAlso (lines(i).Length > 2) Then

                    type_enreg = lines(i).Substring(0, 2) ' Récuperer les deux premiers CARA

                End If

                strNumeroCompte = CStr(General.GetNumeroCompte(lines(i))) ' Pour chaque ligne, on récupère le numéro de compte

                ' A line without an account number, such as a blank line, goes to no output file.
                If (String.IsNullOrEmpty(strNumeroCompte)) Then

                    AddLog("Numéro de compte non trouvé pour la ligne " & lines(i))

                Else

                    Dim cheminFichierNumCompte As String

                    ' Example: input "RELEVE.EXT" gives one "RELEVE_<account>.EXT" per distinct
                    ' account, next to the input, with lines kept in file order.
                    cheminFichierNumCompte = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(FileName), strNomFichierSansExtension & "_" & PartieNomFichier(strNumeroCompte) & ExtensionFichierDecoupe)

                    AddToDictionary(dicFichiers, cheminFichierNumCompte, lines(i)) ' Et on ajoute la ligne dans le dictionnaire qui contiendra le nouveau fichier

                End If

            Next

        Catch ex As Exception
            AddLog("DecoupageCFONB > Erreur > " & ex.Message & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Procède au découpage en extraits des fichiers CFONB
    ''' </summary>
    ''' <param name="FileName">Chemin complet du fichier à traiter</param>
    ''' <param name="dicFichiers">Dictionnaire de fichiers : Dictionary(Of CHEMIN_COMPLET_NOUVEAU_FICHIER, Liste de lignes de chaque fichier)</param>
    ''' <param name="ExtensionFichierDecoupe">Extension du nouveau fichier (exemple '.EXT' ou '.IMP')</param>
    ''' <param name="NomFichierSansExtensionPP">Optionnel : nom du fichier sans extension pour la partie personnalisée (cas d'un fichier renommé dans la partie personnalisée avant le découpage et la duplication)</param>
    Private Sub DecoupageCFONB_ParcoursFichier(FileName As String, ByRef dicFichiers As Dictionary(Of String, List(Of String)), ExtensionFichierDecoupe As String, elts As ElementsFormParcoursFichier, Optional NomFichierSansExtensionPP As String = "")
        Try
            ' CALCUL VARIABLES
            Dim CheminCompletFichierDepart As String = Path.GetDirectoryName(FileName)
            If elts.chkDossierDestination AndAlso Not String.IsNullOrEmpty(elts.txtDossierDestination) Then
                CheminCompletFichierDepart = elts.txtDossierDestination
            End If

            Dim strExtFichierDepart As String = Path.GetExtension(FileName)
            If elts.chkExtensionDestination AndAlso Not String.IsNullOrEmpty(elts.txtExtensionDestination) Then
                ' The configured extension is appended exactly as entered, so it must include its
                ' leading dot; "EXT" would give "RELEVEEXT".
                strExtFichierDepart = elts.txtExtensionDestination
            End If

            Dim strFileOutput As String = Path.GetFileNameWithoutExtension(FileName)
            ' The output name template is the name the caller passes (the typed template only
            ' when its box is checked). When it is empty, the input's base name is used instead.
            If String.IsNullOrEmpty(NomFichierSansExtensionPP) Then NomFichierSansExtensionPP = Path.GetFileNameWithoutExtension(FileName)
            strFileOutput = GetNomFichierDestinationWithParametresDynamiques(NomFichierSansExtensionPP, elts.cboListeComptes, elts)

            Dim lines() As String = File.ReadAllLines(FileName)
            Dim listeCompte As List(Of String) = General.GetListeCompteFromNomListe(elts.cboListeComptes)
            Dim isChaineTrouvee As Boolean = False
            Dim strNumeroDeCompte As String = String.Empty
            Dim listeToutesLesChaines As New List(Of String) ' Utilisée lorsque le IF ne match pas pour remonter tous les comptes trouvés dans les logs

            ' In exclude mode the file always proceeds; only lines of listed accounts are dropped
            ' below.
            If elts.chkListeComptesAExclure Then
                ' S'il y a une liste à exclure, on passe directement au traitement :
                ' les lignes des comptes de la liste sont simplement écartées plus bas
                isChaineTrouvee = True
            Else

                ' On cherche si dans le fichier il existe au moins un compte renseigné dans la liste
                For Each chaine In listeCompte
                    ' On boucle toutes les lignes du fichier pour voir si on trouve le compte au moins une fois
                    For Each ligneDuFichier As String In lines
                        ' Accounts seen are collected only for the log below. Collection stops at
                        ' the first match and may include an empty entry for lines without an
                        ' account.
                        strNumeroDeCompte = CStr(GetNumeroCompte(ligneDuFichier))

                        If Not listeToutesLesChaines.Contains(strNumeroDeCompte) Then
                            listeToutesLesChaines.Add(strNumeroDeCompte)
                        End If

                        ' The match is a case-insensitive substring test. A list entry "12345"
                        ' matches any account number containing "12345" anywhere.
                        If (Not String.IsNullOrEmpty(strNumeroDeCompte) AndAlso strNumeroDeCompte.ToUpper.Contains(chaine.ToUpper)) Then
                            isChaineTrouvee = True
                            AddLog("Le compte '" & strNumeroDeCompte & "' a été trouvé et correspond au compte indiqué dans la liste (" & chaine & "), l'action va s'effectuer")
                            Exit For
                        End If
                    Next
                    'dès qu'au moins une chaine trouvée => on arrête
                    If isChaineTrouvee Then Exit For
                Next
            End If

            ' SI IL N'Y A AUCUN COMPTE TROUVE CORRESPONDANT AVEC LES REGLES DE LA LISTE
            If Not isChaineTrouvee Then
                AddLog("Aucun compte n'a été trouvé correspondant à la liste '" & elts.cboListeComptes & "', action non effectuée")

                AddLog("------ Comptes trouvés dans la règle : ")
                AddLog(String.Join(vbCrLf, listeCompte.ToArray))

                AddLog("------ Comptes trouvés dans le fichier : ")
                AddLog(String.Join(vbCrLf, listeToutesLesChaines.ToArray))

                Exit Sub
            End If

            dicFichiers = New Dictionary(Of String, List(Of String))

            For i As Integer = 0 To lines.Length - 1

                Dim type_enreg As String = String.Empty
                If (Not String.IsNullOrEmpty(lines(i))) AndAlso (lines(i).Length > 2) Then
                    type_enreg = lines(i).Substring(0, 2) ' Récuperer les deux premiers CARA
                End If

                strNumeroDeCompte = CStr(GetNumeroCompte(lines(i)))  ' Pour chaque ligne, on récupère le numéro de compte

                Dim isChaineTrouveeSurLigneDeFichier As Boolean = False
                For Each chaine In listeCompte
                    ' On cherche si le numéro de compte inclut une des chaines
                    If (strNumeroDeCompte.ToUpper.Contains(chaine.ToUpper)) Then
                        isChaineTrouveeSurLigneDeFichier = True
                        Exit For
                    End If
                Next

                If (String.IsNullOrEmpty(strNumeroDeCompte)) Then
                    ' Aucun numéro de compte, on ne fait rien, on passe juste à la ligne suivante
                    AddLog("Numéro de compte non trouvé pour la ligne " & lines(i))
                Else
                    ' In exclude mode a matching line is skipped; in include mode a non-matching
                    ' line is skipped. Every other line is routed to its account's file.
                    If elts.chkListeComptesAExclure = True Then
                        ' TRAITEMENT PAR LISTE DE COMPTES A EXCLURE
                        ' SI LE COMPTE EST PRÉSENT DANS LA LISTE, ON PASSE A LA LIGNE SUIVANTE
                        If isChaineTrouveeSurLigneDeFichier Then
                            AddLog($"Le compte {strNumeroDeCompte} fait partie de la liste des comptes à exclure, passage au compte suivant")
                            Continue For
                        End If
                    Else
                        ' TRAITEMENT PAR LISTE DE COMPTES A CONSERVER
                        ' ON PREND SEULEMENT LES COMPTES PRÉSENTS DANS LA LISTE
                        If Not isChaineTrouveeSurLigneDeFichier Then
                            AddLog($"Le compte {strNumeroDeCompte} ne fait pas partie de la liste des comptes à ajouter, passage au compte suivant")
                            Continue For
                        End If
                    End If

                    Dim strNomFichier As String = strFileOutput
                    If Not String.IsNullOrEmpty(NomFichierSansExtensionPP) Then
                        ' Only a template containing [&NC] gives one file per account. Without it,
                        ' every kept line of every account lands in the same file. The template is
                        ' never empty here, because it was defaulted above.
                        strNomFichier = strFileOutput.Replace("[&NC]", PartieNomFichier(strNumeroDeCompte))
                    End If

                    Dim cheminFichierNumCompte As String = Path.Combine(CheminCompletFichierDepart, strNomFichier & strExtFichierDepart)

                    AddToDictionary(dicFichiers, cheminFichierNumCompte, lines(i)) ' Et on ajoute la ligne dans le dictionnaire qui contiendra le nouveau fichier
                End If
            Next

        Catch ex As Exception
            AddLog("DecoupageCFONB_ParcoursFichier > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Procède au découpage en extraits des fichiers XML
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="dicFichiers"></param>
    ''' <param name="ExtensionFichierDecoupe"></param>
    ''' <param name="NomFichierSansExtensionPP">Optionnel : nom du fichier sans extension pour la partie personnalisée (cas d'un fichier renommé dans la partie personnalisée avant le découpage et la duplication)</param>
    ''' <remarks>Procède au découpage en extraits en tout début de script</remarks>
    Private Sub DecoupageXml(FileName As String, ByRef dicFichiers As Dictionary(Of String, List(Of String)), ExtensionFichierDecoupe As String, Optional NomFichierSansExtensionPP As String = "")

        Dim memStream As MemoryStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            Dim strNomFichierSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
            If Not String.IsNullOrEmpty(NomFichierSansExtensionPP) Then
                strNomFichierSansExtension = NomFichierSansExtensionPP
            End If

            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing


            'Sur certains fichiers XML on a des erreurs sur la lecture du XML (notamment sur des XML comportant des caractères spéciaux)
            'Donc le plan B consiste à lire le contenu en string, supprimer ces caractères puis travailler ensuite sur ce contenu nettoyé (en mémoire)
            Dim dico As IDictionary(Of String, String) = Nothing

            Try
                ' on charge avec en-tête BOM si il y en a une 
                Using reader = New StreamReader(FileName)

                    ' The DTD is parsed, but with no resolver no external resource is fetched. Any
                    ' failure in this probe just leaves dico as Nothing.
                    Dim xdoc = New XPathDocument(XmlReader.Create(reader, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Parse, .XmlResolver = Nothing}))
                    Dim xnav = xdoc.CreateNavigator()

                    xnav.MoveToFollowing(XPathNodeType.Element)
                    dico = xnav.GetNamespacesInScope(XmlNamespaceScope.All)
                End Using
            Catch
            End Try

            'Fix #36 sur un XML 054
            'Parfois le contenu du <Document> est de type <Document xmlns="urn:iso:std:iso:20022:tech:xsd:camt.054.001.02"
            ' Or on initialise toujours Namespace sur "urn:iso:std:iso:20022:tech:xsd:camt.053.001.02"
            ' Donc il faut initialiser le Namespace avec le contenu trouvé dans le dico si présent
            Dim [nameSpace] = "urn:iso:std:iso:20022:tech:xsd:camt.053.001.02"
            ' The first in-scope namespace starting with "urn" wins, trimmed and lower-cased.
            ' Without one, the camt.053.001.02 default stays.
            If (Not dico Is Nothing) Then
                For Each item In dico
                    If (item.Value.Trim.ToLower.StartsWith("urn")) Then
                        [nameSpace] = item.Value.Trim.ToLower
                        Exit For
                    End If
                Next
            End If

            Dim chemin = "//ab:Document/ab:BkToCstmrStmt/ab:Stmt/ab:Acct/ab:Id/ab:IBAN"
            ' Only a namespace containing "camt.054" selects the notification path; every other
            ' namespace uses the statement path.
            If [nameSpace].ToLower.Contains("camt.054") Then
                chemin = "//ab:Document/ab:BkToCstmrDbtCdtNtfctn/ab:Ntfctn/ab:Acct/ab:Id/ab:IBAN"
            End If

            ' TENTATIVE 1 DE LECTURE
            Try
                ' The first attempt loads the raw bytes, so the encoding comes from the BOM or the
                ' XML declaration.
                memStream = New MemoryStream(File.ReadAllBytes(FileName))
                doc.Load(memStream)
            Catch ex As Exception

                AddLog($"WARNING {FileName} > Erreur lecture fichier > {ex.Message} {ex.StackTrace} ", EnumLevelLog.Error)

                ' TENTATIVE 2 DE LECTURE AVEC SUPPRESSION DES CARACTERES SPECIAUX
                AddLog("TENTATIVE SUPPRESSION ACCENTS")
                Try
                    Dim rawData As String
                    ' ReadAllText decodes as UTF-8 by default, after BOM detection.
                    rawData = IO.File.ReadAllText(FileName)

                    rawData = RemoveSpecialCharacters(rawData)

                    memStream = New MemoryStream()
                    sw = New StreamWriter(memStream)

                    sw.Write(rawData)
                    sw.Flush()
                    memStream.Position = 0

                    ' The StreamWriter default encodes the cleaned text as UTF-8 without BOM. The
                    ' input file on disk is left as received: the reloads below for each IBAN read
                    ' the cleaned copy kept in memStream.
                    doc.Load(memStream)

                Catch ex2 As Exception
                    AddLog($"ERROR {FileName} > Erreur lecture fichier après suppression accents > {ex.Message} {ex.StackTrace} ", EnumLevelLog.Error)
                    ' When both reads fail, the outer handler logs the error and rethrows it, so
                    ' the callers write nothing and do not delete the original.
                    Throw
                End Try
            End Try

            Dim nsmanager As XmlNamespaceManager = New XmlNamespaceManager(doc.NameTable)
            nsmanager.AddNamespace("ab", [nameSpace])

            ' Récupère tous les extraits de compte
            Dim documents As XmlNodeList = doc.SelectNodes(chemin, nsmanager)
            ' Zero also lands here, for example when no IBAN matches the chosen path. The whole
            ' file is then kept as a single entry, unchanged.
            Dim nbExtraits As Integer = documents.Count

            ' S'il y a un seul extrait de compte, on ne fait rien (pas de découpage possible), on sort
            If nbExtraits <= 1 Then
                AddLog("Nombre d'extraits = " & nbExtraits & " => Découpage XML non nécessaire")
                ' Read byte for byte in code page 1252, a BOM included, like the split documents below.
                Dim lines() As String = LignesOctetPourOctet(FileName)
                For Each l In lines
                    AddToDictionary(dicFichiers, Path.Combine(Path.GetDirectoryName(FileName), strNomFichierSansExtension & ExtensionFichierDecoupe), l)
                Next
                Exit Sub
            End If

            ' Distinct IBAN texts are kept in document order, spaces included. Several statements
            ' for one IBAN give a single output.
            Dim listIbanToutesLesExtraits As New List(Of String)

            For Each node As XmlNode In documents
                If (Not listIbanToutesLesExtraits.Contains(node.InnerText)) Then
                    listIbanToutesLesExtraits.Add(node.InnerText)
                End If
            Next

            ' On boucle sur tous les IBAN, pour chaque IBAN :
            ' - On charge le fichier XML
            ' - On supprime les extraits qui ne correspondent pas à l'IBAN courant
            ' - On ajoute le contenu obtenu au dictionnaire sous le nom IBAN_NomFichier
            For Each iban As String In listIbanToutesLesExtraits

                ' A fresh document is loaded for each IBAN because the removals below change the
                ' tree. Reusing one document would leave later IBANs with statements already
                ' deleted.
                doc = New XmlDocument()
                doc.XmlResolver = Nothing
                doc.Load(New MemoryStream(memStream.ToArray())) ' on recharge le doc complet

                documents = doc.SelectNodes(chemin, nsmanager)

                If String.IsNullOrEmpty(ExtensionFichierDecoupe) Then ExtensionFichierDecoupe = System.IO.Path.GetExtension(FileName)
                If (Not ExtensionFichierDecoupe.StartsWith(".")) Then ExtensionFichierDecoupe = "." & ExtensionFichierDecoupe

                ' The IBAN comes before the base name, unlike the CFONB split. Example:
                ' "RELEVE.EXT" with IBAN "AB12" gives "AB12_RELEVE.EXT".
                Dim cheminFichierDecoupe As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(FileName), PartieNomFichier(iban) & "_" & strNomFichierSansExtension & ExtensionFichierDecoupe)
                iban = Replace(iban, " ", "")

                Dim IbanDuCompteTraite As String = String.Empty

                For Each node As XmlNode In documents
                    IbanDuCompteTraite = Replace(node.InnerText, " ", "")

                    ' Climbs IBAN, then Id, then Acct, to reach the Stmt or Ntfctn element holding
                    ' it. That whole element is removed from its parent, so each output keeps the
                    ' rest of the document and only the statements of one IBAN.
                    Dim cAccount As XmlNode = node.ParentNode.ParentNode.ParentNode ' noeud de l'extrait contenant l'IBAN

                    If iban <> IbanDuCompteTraite Then
                        'on supprime tout l'extrait
                        cAccount.ParentNode.RemoveChild(cAccount)
                    End If
                Next

                AddLog("Enregistrement des modifications du fichier")

                Dim fichierRez As String = String.Empty
                Using ms As New MemoryStream()
                    doc.Save(ms)

                    fichierRez = CStr(StreamToString(ms))

                    ' Splits on CRLF, LF or CR alike, so each serialized line becomes one entry
                    ' line. Writers add their own line endings later.
                    Dim lines() As String = Regex.Split(fichierRez, "\r?\n|\r")

                    For Each l In lines
                        AddToDictionary(dicFichiers, cheminFichierDecoupe, l)
                    Next
                End Using

            Next

        Catch ex As Exception
            AddLog("DecoupageXML > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            Throw
        Finally
            If (Not sw Is Nothing) Then
                sw.Dispose()
            End If
            If (Not memStream Is Nothing) Then
                memStream.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' At most NbChars - 1 characters are read, and the result is always NbChars long, padded with
    ''' null characters. The default of 500 reads up to 499. An empty string comes back on failure.
    ''' </summary>
    Private Function ReadFirstChars(fileName As String, Optional NbChars As Integer = 500) As String

        Dim result As String = String.Empty
        Try
            Dim tchar(NbChars - 1) As Char
            Using f As StreamReader = New StreamReader(fileName)
                ' Lecture partielle : figer un nombre de caractères dans NbChars
                f.Read(tchar, 0, NbChars - 1)
            End Using

            result = New String(tchar)

        Catch ex As Exception
            AddLog("ReadFirstChars > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try
        Return result
    End Function

    Private Sub DecoupageXml_ParcoursFichiers(FileName As String, ByRef dicFichiers As Dictionary(Of String, List(Of String)), ExtensionFichierDecoupe As String, elts As ElementsFormParcoursFichier, Optional NomFichierSansExtensionPP As String = "")
        Try
            Dim strNomFichierSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
            If Not String.IsNullOrEmpty(NomFichierSansExtensionPP) Then
                ' The name template is processed only when given; otherwise the input's base name
                ' is used, with no [&NC].
                strNomFichierSansExtension = GetNomFichierDestinationWithParametresDynamiques(NomFichierSansExtensionPP, elts.cboListeComptes, elts)
            End If

            Dim CheminCompletFichierDepart As String = Path.GetDirectoryName(FileName)
            If elts.chkDossierDestination AndAlso Not String.IsNullOrEmpty(elts.txtDossierDestination) Then
                CheminCompletFichierDepart = elts.txtDossierDestination
            End If

            Dim strExtFichierDepart As String = Path.GetExtension(FileName)
            If elts.chkExtensionDestination AndAlso Not String.IsNullOrEmpty(elts.txtExtensionDestination) Then
                ' As in the CFONB scan, this extension is appended as entered and must include its
                ' dot.
                strExtFichierDepart = elts.txtExtensionDestination
            End If

            Dim listeCompte As String = elts.cboListeComptes
            Dim listeCompteFromCbo As List(Of String) = General.GetListeCompteFromNomListe(listeCompte)
            Dim chkListeComptesAExclure As Boolean = elts.chkListeComptesAExclure

            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            ' The file is loaded directly, with none of the cleaning fallback of DecoupageXml. An
            ' unreadable file ends in the Catch, and this row produces nothing.
            doc.Load(FileName)

            Dim dico As IDictionary(Of String, String) = Nothing
            Dim [nameSpace] = "urn:iso:std:iso:20022:tech:xsd:camt.053.001.02"

            Try
                ' on charge avec en-tête BOM si il y en a une 
                Using reader = New StreamReader(FileName)

                    Dim xdoc = New XPathDocument(XmlReader.Create(reader, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Parse, .XmlResolver = Nothing}))
                    Dim xnav = xdoc.CreateNavigator()

                    xnav.MoveToFollowing(XPathNodeType.Element)
                    dico = xnav.GetNamespacesInScope(XmlNamespaceScope.All)
                End Using
            Catch
            End Try

            'Fix #36 sur un XML 054
            'Parfois le contenu du <Document> est de type <Document xmlns="urn:iso:std:iso:20022:tech:xsd:camt.054.001.02"
            ' Donc il faut initialiser le Namespace avec le contenu trouvé dans le dico si présent
            If (Not dico Is Nothing) Then
                For Each item In dico
                    If (item.Value.Trim.ToLower.StartsWith("urn")) Then
                        [nameSpace] = item.Value.Trim.ToLower
                        Exit For
                    End If
                Next
            End If

            Dim nsmanager As XmlNamespaceManager = New XmlNamespaceManager(doc.NameTable)
            nsmanager.AddNamespace("ab", [nameSpace])

            Dim chemin = "//ab:Document/ab:BkToCstmrStmt/ab:Stmt/ab:Acct/ab:Id/ab:IBAN"
            If [nameSpace].ToLower.Contains("camt.054") Then
                chemin = "//ab:Document/ab:BkToCstmrDbtCdtNtfctn/ab:Ntfctn/ab:Acct/ab:Id/ab:IBAN"
            End If

            ' Récupère tous les extraits de compte
            Dim documents As XmlNodeList = doc.SelectNodes(chemin, nsmanager)

            Dim listIbanToutesLesExtraits As New List(Of String)

            For Each node As XmlNode In documents
                ' si non présent dans la liste des IBAN de tous les extraits => ajout dans la liste
                If (Not listIbanToutesLesExtraits.Contains(node.InnerText)) Then
                    listIbanToutesLesExtraits.Add(node.InnerText)
                End If
            Next

            ' In exclude mode any file with at least one IBAN proceeds. With no IBAN found,
            ' nothing is done even in exclude mode. In include mode the test here is
            ' case-insensitive.
            Dim isChaineTrouvee As Boolean = False
            For Each IbanFichier As String In listIbanToutesLesExtraits
                If chkListeComptesAExclure Then
                    isChaineTrouvee = True
                Else
                    For Each chaine In listeCompteFromCbo
                        If IbanFichier.ToLower.Contains(chaine.ToLower) Then
                            AddLog("Le compte '" & IbanFichier & "' a été trouvé et correspond au compte indiqué dans la liste (" & chaine & "), l'action va s'effectuer")
                            isChaineTrouvee = True
                            Exit For
                        End If
                    Next
                End If
            Next

            If Not isChaineTrouvee Then
                AddLog("Aucun IBAN de ce fichier ne correspond à la liste à traiter, l'action ne sera pas effectuée")
                Exit Sub
            End If

            ' --- le fichier contient au moins un IBAN de la liste de la règle ---

            If chkListeComptesAExclure Then
                ' SI ON EXCLUT LA LISTE DE COMPTES
                ' Si l'IBAN du fichier fait partie de la liste des comptes à exclure,
                ' on ne fait rien et on passe à l'extrait suivant, sinon on extrait l'IBAN
                For Each IbanFichier As String In listIbanToutesLesExtraits

                    ' On charge un doc à chaque fois que l'on passe sur un nouvel IBAN
                    doc = New XmlDocument()
                    doc.XmlResolver = Nothing
                    doc.Load(FileName)
                    documents = doc.SelectNodes(chemin, nsmanager)

                    Dim isChaineTrouveeSurLigneDeFichier As Boolean = False
                    For Each chaine In listeCompteFromCbo
                        ' This per-IBAN test ignores case, like the presence check above.
                        If IbanFichier.ToLower.Contains(chaine.ToLower) Then
                            isChaineTrouveeSurLigneDeFichier = True
                            AddLog("L'IBAN '" & IbanFichier & "' appartient à la liste des comptes à exclure '" & listeCompte & "'")
                            Exit For
                        End If
                    Next

                    If isChaineTrouveeSurLigneDeFichier = True Then
                        Continue For
                    End If

                    ' If the name template has no [&NC], every IBAN maps to the same key.
                    ' AddToDictionary then appends each reduced document after the previous one in
                    ' a single output file.
                    Dim strNomFichier As String = strNomFichierSansExtension.Replace("[&NC]", PartieNomFichier(IbanFichier.Replace(" ", "")))

                    Dim cheminFichierDecoupe As String = System.IO.Path.Combine(CheminCompletFichierDepart, strNomFichier & strExtFichierDepart)
                    IbanFichier = Replace(IbanFichier, " ", "")

                    Dim IbanDuCompteTraite As String = String.Empty

                    For Each node As XmlNode In documents
                        IbanDuCompteTraite = Replace(node.InnerText, " ", "")

                        Dim cAccount As XmlNode = node.ParentNode.ParentNode.ParentNode ' noeud de l'extrait contenant l'IBAN

                        If IbanFichier <> IbanDuCompteTraite Then
                            'on supprime tout l'extrait
                            cAccount.ParentNode.RemoveChild(cAccount)
                        End If
                    Next

                    AddLog("Enregistrement des modifications du fichier")

                    Dim fichierRez As String = String.Empty
                    Using ms As New MemoryStream()
                        doc.Save(ms)

                        fichierRez = CStr(StreamToString(ms))

                        Dim lines() As String = Regex.Split(fichierRez, "\r?\n|\r")

                        For Each l In lines
                            AddToDictionary(dicFichiers, cheminFichierDecoupe, l)
                        Next
                    End Using
                Next
            Else

                ' ON PREND SEULEMENT LES COMPTES PRÉSENTS DANS LA LISTE
                For Each IbanFichier As String In listIbanToutesLesExtraits

                    ' On charge un doc à chaque fois que l'on passe sur un nouvel IBAN
                    doc = New XmlDocument()
                    doc.XmlResolver = Nothing
                    doc.Load(FileName)
                    documents = doc.SelectNodes(chemin, nsmanager)

                    Dim isChaineTrouveeSurLigneDeFichier As Boolean = False
                    For Each chaine In listeCompteFromCbo
                        If IbanFichier.ToLower.Contains(chaine.ToLower) Then
                            isChaineTrouveeSurLigneDeFichier = True
                            AddLog("L'IBAN '" & IbanFichier & "' appartient à la liste des comptes '" & listeCompte & "'")
                            Exit For
                        End If
                    Next

                    If isChaineTrouveeSurLigneDeFichier = False Then
                        Continue For
                    End If

                    Dim strNomFichier As String = strNomFichierSansExtension.Replace("[&NC]", PartieNomFichier(IbanFichier.Replace(" ", "")))

                    Dim cheminFichierDecoupe As String = System.IO.Path.Combine(CheminCompletFichierDepart, strNomFichier & strExtFichierDepart)
                    IbanFichier = Replace(IbanFichier, " ", "")

                    Dim IbanDuCompteTraite As String = String.Empty

                    For Each node As XmlNode In documents
                        IbanDuCompteTraite = Replace(node.InnerText, " ", "")

                        Dim cAccount As XmlNode = node.ParentNode.ParentNode.ParentNode ' noeud de l'extrait contenant l'IBAN

                        If IbanFichier <> IbanDuCompteTraite Then
                            'on supprime tout l'extrait
                            cAccount.ParentNode.RemoveChild(cAccount)
                        End If
                    Next

                    AddLog("Enregistrement des modifications du fichier")

                    Dim fichierRez As String = String.Empty
                    Using ms As New MemoryStream()
                        doc.Save(ms)

                        fichierRez = CStr(StreamToString(ms))

                        Dim lines() As String = Regex.Split(fichierRez, "\r?\n|\r")

                        For Each l In lines
                            AddToDictionary(dicFichiers, cheminFichierDecoupe, l)
                        Next
                    End Using
                Next
            End If

        Catch ex As Exception
            AddLog("DecoupageXML_ParcoursFichier > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string on failure. The UTF-8 writer emits a BOM, which the UTF-8 reader
    ''' strips, so the result starts at the XML declaration. Output is on one line, with the ds and
    ''' xsi prefixes declared.
    ''' </summary>
    Public Function SerializeObjectToXML(input As Object, type As Type) As String
        Dim xmlContent As String = String.Empty

        Dim msXml = New MemoryStream()
        Dim xtw = New Xml.XmlTextWriter(msXml, Encoding.UTF8)
        xtw.Formatting = Formatting.None

        Dim ns As New XmlSerializerNamespaces()
        ns.Add("ds", "http://www.w3.org/2000/09/xmldsig#")
        ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance")

        Dim sw As New StringWriter()

        Try
            Dim s = New Xml.Serialization.XmlSerializer(type)
            s.Serialize(xtw, input, ns)
            xtw.Flush()
            msXml.Seek(0, SeekOrigin.Begin)

            Dim sr As StreamReader
            sr = New StreamReader(msXml, Encoding.UTF8)

            xmlContent = sr.ReadToEnd()

        Catch e As Exception
            Debug.WriteLine(e.Message)
        Finally
            sw.Close()
            msXml.Close()
            xtw.Close()
        End Try

        Return xmlContent
    End Function

    ''' <summary>
    ''' Returns Nothing when the text cannot be deserialized. With no resolver, no external resource
    ''' is fetched.
    ''' </summary>
    Public Function DeserializeXMLToObject(input As String, type As Type)
        Dim result As Object = Nothing
        Dim ser As New System.Xml.Serialization.XmlSerializer(type)

        Try
            Dim reader As New Xml.XmlTextReader(New IO.StringReader(input))
            reader.XmlResolver = Nothing
            result = ser.Deserialize(reader)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        Return result
    End Function

    Public Function GenerateStreamFromString(s As String) As Stream
        Try
            Dim memStream = New MemoryStream()
            ' The writer is not disposed because that would close the stream being returned. The
            ' caller owns the stream, which holds UTF-8 without BOM.
            Dim writer = New StreamWriter(memStream)
            writer.Write(s)
            writer.Flush()
            memStream.Position = 0
            Return memStream
        Catch ex As Exception
            AddLog("GenerateStreamFromString > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try
        Return Nothing
    End Function

    Public Function GenerateStreamFromStringB64(s As String) As Stream
        ' Invalid base64 throws FormatException here, and it is left to the caller.
        Dim data As Byte() = Convert.FromBase64String(s)
        Dim memStream = New MemoryStream(data)
        memStream.Position = 0
        Return memStream
    End Function

    ''' <summary>
    ''' Procède au scénario personnalisé
    ''' </summary>
    ''' <param name="CheminCompletFichier"></param>
    ''' <param name="err"></param>
    Private Sub TraitementPartiePersonnalisee(CheminCompletFichier As String, ByRef err As String, ByRef isActionPersonnaliseeExistante As Boolean)

        Try
            Dim listeActions As List(Of ElementsFormAjoutPerso) = Parametres.Perso_Actions
            If listeActions Is Nothing OrElse listeActions.Count = 0 Then
                AddLog("Aucune action personnalisée définie")
                Exit Sub
            End If

            Dim s = If(listeActions.Count > 1, "s", "")
            AddLog(listeActions.Count & " action" & s & " paramétrée" & s)

            ' Ajout #78 : on ne signale une action personnalisée existante que si on entre effectivement dans la boucle ci-dessous
            isActionPersonnaliseeExistante = True

            Dim compteurActionsPerso As Integer = 0

            Dim isActionEffectuee As Boolean = False

            ' Actions run in list order on the same path. An exception from any action ends the
            ' loop in the outer handler, so later actions and the unmatched-file handling do not
            ' run.
            For Each action As ElementsFormAjoutPerso In listeActions

                compteurActionsPerso += 1

                AddLog("Passage à l'action n°" & compteurActionsPerso)
                AddLog("Détails de l'action = " & Environment.NewLine & action.ToString)

                Dim isConditionRemplie As Boolean = False

                ' The global handler receives the caller's existence flag by reference and only
                ' ever sets it to True, when its condition matches. The file-scan handler clears
                ' its flag on entry, so it gets one of its own: a file-scan action cannot undo the
                ' existence flag, and simple mode stays skipped once custom actions exist.
                Dim isParcoursEffectue As Boolean = False
                If action.Global_rbActionGlobalesSurFichier Then
                    ' Intégration avec duplication, découpage, renommage, suppression, etc ...
                    TraitementPartiePersonnalisee_ActionsGlobales(isConditionRemplie, CheminCompletFichier, action, isActionPersonnaliseeExistante)

                ElseIf action.Global_rbActionParcoursFichier Then
                    ' Intégration avec gestion des extraits de compte
                    TraitementPartiePersonnalisee_ParcoursFichier(isConditionRemplie, CheminCompletFichier, action, isParcoursEffectue)
                End If

                ' This records a matched condition, not a successful write.
                If isConditionRemplie Then
                    isActionEffectuee = True
                End If
            Next


            ' The files-outside-rules handling runs only when no action matched its condition. A
            ' matched action whose writes failed still counts as matched.
            If isActionEffectuee = False Then
                ' GESTION DES FICHIERS NE REPONDANT PAS AUX CRITERES (supprimer, renommer, déplacer)
                ' Seulement si aucune action n'a vu ses conditions remplies - ref issue #92

                TraitementPartiePersonnalisee_GestionFichierNeRepondantPasAuxCriteresDesRegles(CheminCompletFichier)
            End If

        Catch ex As Exception
            AddLog("TraitementPartiePersonnalisee > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try

    End Sub

    Private Sub TraitementPartiePersonnalisee_GestionFichierNeRepondantPasAuxCriteresDesRegles(OLD_CheminCompletFichier As String)

        Try
            ' These lines go through MyLog directly, so they carry no session id prefix.
            MyLog.Info($"Aucune condition remplie pour traiter le fichier {OLD_CheminCompletFichier}, traitement du fichier ne répondant pas aux critères")

            ' TRAITEMENT DU FICHIER SI AUCUNE REGLE PERSO NE S'APPLIQUE

            ' SUPPRESSION FICHIER
            If (Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.TypeActionFichierDansAucuneRegle = Parametres.EnumTypeActionFichierDansAucuneRegle.SupprimerFichier) Then
                MyLog.Info($"Tentative de suppression du fichier {OLD_CheminCompletFichier} ...")

                Dim isFileDeleted As Boolean = False
                DeleteFile(OLD_CheminCompletFichier, isFileDeleted)

                If isFileDeleted Then MyLog.Info("Suppression du fichier OK") Else MyLog.Error($"Impossible de supprimer le fichier {OLD_CheminCompletFichier}")


            Else
                ' Gestion Cas #1 : HORODATAGE + DEPLACER le fichier si VALEURS OK
                ' Gestion Cas #2 : DEPLACER seul SI RENSEIGNE et accessible
                ' Gestion Cas #3 : MODIFIER l'extension SI RENSEIGNEE

                ' DEF ACTIONS PAR DEFAUT
                Dim isActionToMove As Boolean = Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.IsDeplacer
                Dim isActionToChangeExtension As Boolean = Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.IsModifierExtension

                MyLog.Info($"DEPLACER_FICHIER = {isActionToMove}")
                MyLog.Info($"MODIFIER_EXTENSION = {isActionToChangeExtension}")

                ' Cas #0 = tests préalables pour vérifier les réglages à mettre en place
                Dim strDossierDestination As String = String.Empty
                Dim strNouvelleExtension As String = String.Empty

                If isActionToMove Then
                    strDossierDestination = Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.NouveauDossier
                    If String.IsNullOrEmpty(strDossierDestination) Then
                        MyLog.Warning("Déplacement du fichier actif, mais le dossier n'a pas été renseigné dans le fichier ScriptPostTeletran.ini, valeur 'divers_txtNouveauDossier'")
                        isActionToMove = False
                    ElseIf Not Directory.Exists(strDossierDestination) Then
                        MyLog.Warning($"Dossier de déplacement '{strDossierDestination}' introuvable ou inaccessible")
                        strDossierDestination = String.Empty
                        isActionToMove = False
                    End If
                End If

                ' On ne traite que celles qui sont correctement renseignées
                If isActionToChangeExtension Then
                    ' On retire les caractères spéciaux, espaces et points du nom de la nouvelle extension
                    strNouvelleExtension = Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.NouvelleExtension
                    ' Control characters, spaces and dots are removed, then the result is
                    ' upper-cased. Example: " .txt" becomes "TXT". An empty or longer-than-20
                    ' result turns the extension change off.
                    strNouvelleExtension = RemoveSpecialCharacters(strNouvelleExtension).Replace(" ", "").Replace(".", "").ToUpper()

                    If String.IsNullOrEmpty(strNouvelleExtension) Then
                        MyLog.Warning("Modification d'extension active, mais la nouvelle extension n'a pas été renseignée dans le fichier ScriptPostTeletran.ini, valeur 'divers_txtNouvelleExtension'")
                        isActionToChangeExtension = False
                    Else
                        If strNouvelleExtension.Length > 20 Then
                            MyLog.Warning($"Modification d'extension active, mais la nouvelle extension est trop longue (taille : {strNouvelleExtension.Length} caractères, maximum autorisé = 20 caractères)")
                            isActionToChangeExtension = False
                        End If
                    End If
                End If

                ' Update info à destination de l'utilisateur
                If isActionToMove = True AndAlso Not String.IsNullOrEmpty(strDossierDestination) Then MyLog.Info($"Déplacement du fichier dans le dossier {strDossierDestination}")
                If isActionToChangeExtension = True AndAlso Not String.IsNullOrEmpty(strNouvelleExtension) Then MyLog.Info($"Modification de l'extension du fichier en {strNouvelleExtension}")

                Dim strDEFDirectoryName As String = Path.GetDirectoryName(OLD_CheminCompletFichier)
                Dim strDEFFilename As String = Path.GetFileNameWithoutExtension(OLD_CheminCompletFichier)
                Dim strDEFExtension As String = Path.GetExtension(OLD_CheminCompletFichier)

                Dim strNEW_DirectoryName As String = strDEFDirectoryName
                Dim strNEW_FilenameWithoutExtension As String = strDEFFilename
                Dim strNEW_Extension As String = strDEFExtension.TrimStart("."c)

                Select Case Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.TypeActionFichierDansAucuneRegle
                    Case Parametres.EnumTypeActionFichierDansAucuneRegle.HorodaterFichier

                        MyLog.Info("Horodatage du fichier")
                        ' Appends 16 characters: an underscore, ddMMyyyy, an underscore and
                        ' HHmmss.
                        strNEW_FilenameWithoutExtension = $"{strDEFFilename}_{DateTime.Now:ddMMyyyy_HHmmss}"
                        ' The 255 limit applies to the base name only; the folder and the
                        ' extension add to the full path length.
                        If strNEW_FilenameWithoutExtension.Length > 255 Then strNEW_FilenameWithoutExtension = strNEW_FilenameWithoutExtension.Substring(0, 255)

                        MyLog.Info($"OLD_FilenameWithoutExtension = {strDEFFilename}")
                        MyLog.Info($"NEW_FilenameWithoutExtension = {strNEW_FilenameWithoutExtension}")


                    Case Parametres.EnumTypeActionFichierDansAucuneRegle.NePasHorodaterNiSupprimerFichier

                        MyLog.Info("Pas d'horodatage ni de suppression du fichier")

                    ' For any other setting, moving and changing the extension are not applied,
                    ' even when they are configured.
                    Case Else
                        MyLog.Info("Aucune action paramétrée")
                        Exit Sub
                End Select

                ' EXTENSION PART
                If isActionToChangeExtension Then
                    strNEW_Extension = strNouvelleExtension
                    MyLog.Info($"Modification d'extension: OLD:'{strDEFExtension}', NEW:'{strNouvelleExtension}'")
                End If

                ' DIRECTORY PART 
                If isActionToMove Then
                    strNEW_DirectoryName = strDossierDestination
                    MyLog.Info($"Déplacement fichier: OLD:'{strDEFDirectoryName}', NEW:'{strNEW_DirectoryName}'")
                End If

                ' On construit finalement l'emplacement du nouveau fichier
                ' On réassemble filename + extension nouvelle ou ancienne
                Dim NEW_CheminCompletFichier As String = Path.Combine(strNEW_DirectoryName, $"{strNEW_FilenameWithoutExtension}.{strNEW_Extension}")

                ' RECAP
                MyLog.Info("Récapitulatif des modifications du fichier : ")

                MyLog.Info($"Ancien fichier : {OLD_CheminCompletFichier}")
                MyLog.Info($"Nouveau fichier : {NEW_CheminCompletFichier}")

                ' Déplacement du fichier avec les nouveaux paramètres (jusqu'à 5 tentatives)
                ' Nothing to change: moving the file onto itself would delete it (MoveFile deletes the destination first)
                If Path.GetFullPath(NEW_CheminCompletFichier) = Path.GetFullPath(OLD_CheminCompletFichier) Then Exit Sub
                Dim isFileMoved As Boolean = False
                MoveFile(OLD_CheminCompletFichier, NEW_CheminCompletFichier, isFileMoved)

                If Not isFileMoved Then MyLog.Warning($"Erreurs lors des modifications du fichier {OLD_CheminCompletFichier} vers {NEW_CheminCompletFichier}") Else MyLog.Warning($"Modifications du fichier {OLD_CheminCompletFichier} vers {NEW_CheminCompletFichier} OK")

            End If
        Catch ex As Exception
            MyLog.Error($"TraitementPartiePersonnalisee_GestionFichierNeRepondantPasAuxCriteresDesRegles > Erreur > {ex.Message} {ex.StackTrace}")
        End Try

    End Sub

    ' Suppression avec 5 essais, car des problèmes ont été observés sur serveur lors des suppressions uniques
    Public Sub DeleteFile(fileToDelete As String, ByRef isFileDeleted As Boolean)
        ' Makes up to five attempts, pausing one second after each failure, including the last, so
        ' the worst case is about five seconds. A file that is already absent counts as deleted.
        Dim iNbEssais As Integer = 5
        Dim iNbAppel As Integer = 0

        isFileDeleted = False

        Do While iNbAppel < iNbEssais
            iNbAppel += 1
            Try
                If Not File.Exists(fileToDelete) Then
                    isFileDeleted = True
                    Exit Sub
                End If
                File.Delete(fileToDelete)
                isFileDeleted = True
                Exit Sub
            Catch ex As Exception
                MyLog.Warning($"DeleteFile [{iNbAppel}/{iNbEssais}] > Erreur > {ex.Message} {ex.StackTrace}")
                MyLog.Warning("Pause d'une seconde avant nouvelle tentative ...")
                System.Threading.Thread.Sleep(1000)
                MyLog.Warning("Pause d'une seconde effectuée, nouvelle tentative")
            End Try
        Loop

        MyLog.Error($"Could not delete file {fileToDelete}")

    End Sub

    ' Déplacement avec 5 essais, car des problèmes ont été observés sur serveur lors des opérations uniques
    Public Sub MoveFile(CheminCompletFichierBefore As String, CheminCompletFichierAfter As String, ByRef isFileMoved As Boolean)
        ' Makes up to five attempts. An existing destination is first removed through DeleteFile,
        ' which makes its own five attempts, so the worst case is about 30 seconds. Because the
        ' destination is deleted before the move, CheminCompletFichierAfter must never name the
        ' same file as CheminCompletFichierBefore. A missing source is also retried five times.
        Dim iNbEssais As Integer = 5
        Dim iNbAppel As Integer = 0

        isFileMoved = False

        Do While iNbAppel < iNbEssais
            iNbAppel += 1
            Try
                If Not File.Exists(CheminCompletFichierBefore) Then Throw New Exception($"CheminCompletFichierBefore {CheminCompletFichierBefore} inexistant ou inaccessible")
                If File.Exists(CheminCompletFichierAfter) Then

                    ' On traite le cas du fichier de destination existant AVANT de déplacer, cela permet de renvoyer un message clair

                    MyLog.Info($"déplacement fichier {CheminCompletFichierBefore} => {CheminCompletFichierAfter}, le fichier {CheminCompletFichierAfter} existe déjà")
                    MyLog.Info($"Tentative suppression fichier {CheminCompletFichierAfter} avant déplacement ...")
                    Dim isFileDeleted As Boolean = False
                    DeleteFile(CheminCompletFichierAfter, isFileDeleted)

                    If Not isFileDeleted Then Throw New Exception($"Erreur déplacement fichier {CheminCompletFichierBefore} => {CheminCompletFichierAfter}, le fichier {CheminCompletFichierAfter} existe déjà")
                    MyLog.Info($"Fichier correctement supprimé avant déplacement : {CheminCompletFichierAfter}")
                End If
                File.Move(CheminCompletFichierBefore, CheminCompletFichierAfter)
                isFileMoved = True
                Exit Sub
            Catch ex As Exception
                MyLog.Warning($"MoveFile [{iNbAppel}/{iNbEssais}] Before:{CheminCompletFichierBefore} => After:{CheminCompletFichierAfter} > Erreur > {ex.Message} {ex.StackTrace}")
                MyLog.Warning("Pause d'une seconde avant nouvelle tentative ...")
                System.Threading.Thread.Sleep(1000)
                MyLog.Warning("Pause d'une seconde effectuée, nouvelle tentative")
            End Try
        Loop

        MyLog.Error($"Could not move file Before:{CheminCompletFichierBefore} => After:{CheminCompletFichierAfter}")

    End Sub

    ''' <summary>
    ''' Each entry is written into DossierDestination with its own base name, date tokens replaced
    ''' and the given extension. The exception is renaming without splitting, which uses the rename
    ''' text. Files are overwritten and written in code page 1252. The first failure stops the
    ''' remaining entries for this folder and is only logged.
    ''' </summary>
    Public Sub TraitementFichiersDecoupes(action As ElementsFormAjoutPerso, dicFichiers As Dictionary(Of String, List(Of String)), DossierDestination As String, strExtensionDestination As String)
        Try
            For Each fichier As KeyValuePair(Of String, List(Of String)) In dicFichiers
                Dim FichierDecoupe As String = fichier.Key
                Dim listeLignes As List(Of String) = fichier.Value

                ' RENOMMAGE AVEC QUOI ? 
                ' Le choix se fait avec action.chkRenommerFichierSansExtension : cela peut être le nom du fichier traité sans extension ou bien,
                ' si renommage du fichier de départ, le renommage saisi dans action.txtRenommageSansExtension 

                ' Traitement 1 : SANS l'option de découpage, le renommage peut se faire 
                If action.chkRenommerFichierSansExtension AndAlso Not action.chkDecoupage Then

                    Dim strNomFichierTraiteSansExtension As String = action.txtRenommageSansExtension
                    ReplaceNomFichierDestinationWithParametresDynamiques(strNomFichierTraiteSansExtension)

                    FichierDecoupe = System.IO.Path.Combine(DossierDestination, strNomFichierTraiteSansExtension & strExtensionDestination)

                Else
                    ' Traitement 2 : sinon nom de fichier traité par défaut
                    Dim strNomfichierDecoupeSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(FichierDecoupe)
                    ReplaceNomFichierDestinationWithParametresDynamiques(strNomfichierDecoupeSansExtension)

                    FichierDecoupe = System.IO.Path.Combine(DossierDestination, strNomfichierDecoupeSansExtension & strExtensionDestination)
                End If

                AddLog("Création du fichier " & FichierDecoupe & " ...")
                Using sw As New StreamWriter(FichierDecoupe, False, Encoding.GetEncoding(1252))
                    For Each ligne As String In listeLignes
                        sw.WriteLine(ligne)
                    Next
                End Using
                AddLog("Fichier " & FichierDecoupe & " correctement créé")
            Next
        Catch ex As Exception
            AddLog("TraitementFichiersDecoupes > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try
    End Sub

    Public Function SerializeDataTableToString(dt As DataTable) As String
        Dim buffer As String = String.Empty
        Try
            ' DataTable.WriteXml refuses a table without a name, hence the default.
            If (String.IsNullOrEmpty(dt.TableName)) Then dt.TableName = "table"
            Using sw As New IO.StringWriter()
                dt.WriteXml(sw)
                buffer = sw.ToString()
            End Using
        Catch ex As Exception
            AddLog("SerializeDataTableToString > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try
        Return buffer
    End Function

    Public Function DeserializeStringToDatatable(strDatatable As String) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim ds As New DataSet
            If Not String.IsNullOrEmpty(strDatatable) Then
                Using sR As MemoryStream = GenerateStreamFromString(strDatatable)
                    ds.ReadXml(sR)
                    ' Only the first table is returned. Nothing comes back for an empty string or
                    ' an unreadable one.
                    dt = ds.Tables(0)
                End Using
            End If
        Catch ex As Exception
            AddLog("DeserializeStringToDatatable > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Permet de transformer un type d'objet en string
    ''' </summary>
    ''' <param name="objObject"></param>
    ''' <param name="blnUseNothing">False pour valeur Vide "", True pour valeur par défaut (NOTHING)</param>
    ''' <returns></returns>
    Public Function TransformeCStr(objObject As Object, Optional blnUseNothing As Boolean = False, Optional blnTrim As Boolean = True) As String
        ' Nothing always gives "", whatever blnUseNothing says. Only the listed types are
        ' converted, with culture-dependent ToString. Any other type, Long for instance, gives "".
        If IsNothing(objObject) Then
            Return ""
        ElseIf IsDBNull(objObject) Then
            Return CStr(IIf(blnUseNothing, Nothing, ""))
        ElseIf objObject.GetType().ToString() = GetType(String).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(DateTime).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(Integer).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(Double).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(Decimal).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(Int16).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        ElseIf objObject.GetType().ToString() = GetType(Boolean).ToString() Then
            Return If(blnTrim, Trim(objObject.ToString()), objObject.ToString())
        Else
            Return ""
        End If
    End Function

    Private Sub TraitementPartiePersonnalisee_ActionsGlobales(ByRef isConditionRemplie As Boolean, CheminCompletFichier As String, Action As ElementsFormAjoutPerso, ByRef isActionEffectuee As Boolean)
        AddLog("Traitement personnalisé : Actions globales sur le fichier")

        ' The extension test ignores dots and case. The other three tests compare the upper-cased
        ' file name, extension included. An empty condition text matches every file for contains,
        ' starts and ends. Any other condition label never matches.
        Select Case Action.cboCondition
            Case "L'extension est"

                Dim ext As String = System.IO.Path.GetExtension(CheminCompletFichier).Replace(".", "")
                Dim cExt As String = Action.txtCondition.Replace(".", "")

                If (ext.Equals(cExt, StringComparison.InvariantCultureIgnoreCase)) Then
                    isConditionRemplie = True
                End If

            Case "Le fichier contient"

                Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)

                If (fic.ToUpper.Contains(Action.txtCondition.ToUpper)) Then
                    isConditionRemplie = True
                End If

            Case "Le fichier commence par"

                Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)

                If (fic.ToUpper.StartsWith(Action.txtCondition.ToUpper)) Then
                    isConditionRemplie = True
                End If

            Case "Le fichier termine par"

                Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)

                If (fic.ToUpper.EndsWith(Action.txtCondition.ToUpper)) Then
                    isConditionRemplie = True
                End If

        End Select

        If (isConditionRemplie = False) Then
            AddLog("Les conditions ne sont pas remplies pour le fichier " & CheminCompletFichier)
            Exit Sub
        End If

        ' Si condition vérifiée => on effectue effectivement des actions (découpage, déplacement, etc ...)
        AddLog("Les conditions sont remplies pour le fichier " & CheminCompletFichier & ", traitement")
        isActionEffectuee = True

        ' GESTION DU RENOMMAGE AVEC LA VALEUR PAR DEFAUT
        ' (initialisation avec le nom du fichier à traiter)
        Dim strNomFichierTraiteSansExtension As String = System.IO.Path.GetFileNameWithoutExtension(CheminCompletFichier)

        ' GESTION DU RENOMMAGE SI REQUIS 
        ' (écrasement avec la valeur de renommage si elle a été définie)
        If (Action.chkRenommerFichierSansExtension) Then
            strNomFichierTraiteSansExtension = Action.txtRenommageSansExtension
            If (Not String.IsNullOrEmpty(strNomFichierTraiteSansExtension)) Then
                ReplaceNomFichierDestinationWithParametresDynamiques(strNomFichierTraiteSansExtension)
            End If
            AddLog("Renommage du nom fichier sans extension en " & strNomFichierTraiteSansExtension)
        End If

        ' GESTION DE L'EXTENSION DU FICHIER A TRAITER

        Dim strExtensionDestination As String = System.IO.Path.GetExtension(CheminCompletFichier).Replace(".", "")
        If (Action.chkRenommerExtension) Then
            ' Example: "txt" or ".txt" gives ".TXT". Without renaming, the current extension is
            ' upper-cased, so ".ext" gives ".EXT".
            strExtensionDestination = Action.txtRenommageExtension.ToUpper().Replace(".", "")
            AddLog("Renommage de l'extension en " & strExtensionDestination)
        End If
        ' Avec un . devant
        strExtensionDestination = "." & strExtensionDestination.ToUpper()

        Dim dicFichiers As New Dictionary(Of String, List(Of String))

        If Action.chkDecoupage = True Then
            ' Action de découpage !
            AddLog("Découpage du fichier '" & CheminCompletFichier & "'")

            If Action.Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.CODA Then
                ' Cas fichier CODA
                AddLog("Type de fichier à découper : CODA")
                DecoupageCODA(CheminCompletFichier, dicFichiers, strExtensionDestination, strNomFichierTraiteSansExtension)

            Else

                AddLog("Type de fichier à découper : Extraits")

                ' Cas fichier extraits
                If isXML(CheminCompletFichier) Then
                    DecoupageXml(CheminCompletFichier, dicFichiers, strExtensionDestination, strNomFichierTraiteSansExtension)
                Else
                    DecoupageCFONB(CheminCompletFichier, dicFichiers, strExtensionDestination, strNomFichierTraiteSansExtension)
                End If

            End If

        Else
            ' Sans découpage
            AddLog("Pas de découpage")
            ' juste renommage extension et éventuellement renommage du nom de fichier
            Dim lignesDeFichier As New List(Of String)
            Dim nomCompletFichier As String
            ' The content is re-read as text and later written in code page 1252 with CRLF
            ' endings. The output bytes can therefore differ from the original's; an XML file is
            ' read byte for byte in code page 1252, so only its line endings can.
            Dim lines() As String = If(isXML(CheminCompletFichier), LignesOctetPourOctet(CheminCompletFichier), File.ReadAllLines(CheminCompletFichier))

            For i As Integer = 0 To lines.Length - 1
                Dim line As String = lines(i)
                lignesDeFichier.Add(line)
            Next

            ' On reconstitue le chemin avec les nouvelles caractéristiques de fichier
            nomCompletFichier = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(CheminCompletFichier), strNomFichierTraiteSansExtension & strExtensionDestination)

            ' Ajout de l'entrée dans le dictionnaire
            dicFichiers.Add(nomCompletFichier, lignesDeFichier)
        End If

        Dim compteur As Integer = 0
        If (Action.rbAction = "Déplacer" OrElse Action.rbAction = "Dupliquer") Then
            If (Action.rbAction = "Dupliquer") Then
                AddLog("Duplication dans les dossiers " & Action.rtbDossiers.Replace("###", ", "))

                ' With Dupliquer, the original's own folder is appended to the action's folder
                ' list, so a copy is also written next to the original. This assignment changes
                ' the action object itself, not a local copy.
                Action.rtbDossiers += ("###" & System.IO.Path.GetDirectoryName(CheminCompletFichier))
            Else
                AddLog("Déplacement dans les dossiers " & Action.rtbDossiers.Replace("###", ", "))
            End If

            ' Folders are stored joined by "###". Splitting on "#" yields empty pieces between
            ' them, which are skipped. A folder path containing "#" would be cut into pieces.
            For Each folder As String In Action.rtbDossiers.Split("#"c)
                If Not String.IsNullOrEmpty(folder) Then

                    TraitementFichiersDecoupes(Action, dicFichiers, folder, strExtensionDestination)

                End If
            Next

        Else 'action = renommer

            ' RENOMMAGE AVEC OU SANS DECOUPAGE

            If (dicFichiers.Count > 0) Then
                ' RENOMMAGE AVEC DECOUPAGE
                TraitementFichiersDecoupes(Action, dicFichiers, Path.GetDirectoryName(CheminCompletFichier), strExtensionDestination)
            Else
                ' RENOMMAGE SANS DECOUPAGE

                ' On reconstitue le chemin avec les nouvelles caractéristiques de fichier
                Dim nomCompletFichier As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(CheminCompletFichier), strNomFichierTraiteSansExtension & strExtensionDestination)
                Dim contenu = File.ReadAllBytes(CheminCompletFichier)

                AddLog("Création du fichier '" & nomCompletFichier & "' ...")

                Try
                    File.WriteAllBytes(nomCompletFichier, contenu)
                    AddLog("Fichier '" & nomCompletFichier & "' correctement créé")
                Catch ex As Exception
                    AddLog("Erreur lors de la création du fichier " & nomCompletFichier & " : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                End Try
            End If
        End If

        ' Deletion does not depend on the writes above. TraitementFichiersDecoupes logs its own
        ' errors and returns normally.
        If Not Action.chkConserverFichierOrigine Then
            AddLog("Tentative de suppression du fichier d'origine " & CheminCompletFichier & " ...")
            Try
                File.Delete(CheminCompletFichier)
            Catch ex As Exception
                AddLog("Erreur lors de la suppression du fichier d'origine : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            End Try
        Else
            AddLog("Le fichier d'origine doit être conservé, pas de suppression")
        End If

    End Sub

    ''' <summary>
    ''' Permet de transformer les paramètres dynamiques propres au générateur de fichier dans le nom de fichier
    ''' </summary>
    ''' <param name="NomFichier">Nom du fichier qui a besoin des paramètres dynamiques</param>
    Private Sub ReplaceNomFichierDestinationWithParametresDynamiques(ByRef NomFichier As String)
        ' Only the date tokens are replaced here, with today's date; [&QQ], [&LC] and [&NC] stay
        ' as typed on this path.
        If (String.IsNullOrEmpty(NomFichier)) Then Exit Sub
        NomFichier = NomFichier.Replace("[&JJ]", DateTime.Today.ToString("dd-MM-yyyy"))
        NomFichier = NomFichier.Replace("[&J2]", DateTime.Today.ToString("yyyy-MM-dd"))
        NomFichier = NomFichier.Replace("[&ANNEE]", DateTime.Today.ToString("yyyy"))
        NomFichier = NomFichier.Replace("[&MOIS]", DateTime.Today.ToString("MM"))
        NomFichier = NomFichier.Replace("[&JOUR]", DateTime.Today.ToString("dd"))
    End Sub

    ''' <summary>
    ''' Permet de traiter les fichiers avec une condition donnée
    ''' </summary>
    ''' <param name="isConditionRemplie">Correspond à l'état des conditions (si EXTENSION = XML par exemple : true si le fichier présente bien cette extension)</param>
    ''' <param name="CheminCompletFichier"></param>
    ''' <param name="action"></param>
    ''' <param name="isActionEffectuee"></param>
    Private Sub TraitementPartiePersonnalisee_ParcoursFichier(ByRef isConditionRemplie As Boolean, CheminCompletFichier As String, action As ElementsFormAjoutPerso, ByRef isActionEffectuee As Boolean)
        isActionEffectuee = False
        isConditionRemplie = False

        ' On vérifie qu'au moins une sélection de condition est vraie
        ' Sinon, on peut ignorer le traitement suivant
        Try
            AddLog("Traitement personnalisé : Action de parcours de fichier")

            ' The conditions are tried in order: extension, starts with, contains, ends with. The
            ' first match wins. An unchecked or empty condition is ignored, so with none set the
            ' action never runs.
            If action.Parcours_chkExtension AndAlso Not String.IsNullOrEmpty(action.Parcours_txtExtension) Then
                Dim strExtSaisie As String = "." & action.Parcours_txtExtension.Replace(".", "").ToUpper()
                Dim strExtFichierATraiter As String = "." & System.IO.Path.GetExtension(CheminCompletFichier).Replace(".", "").ToUpper()
                If strExtFichierATraiter.Equals(strExtSaisie) Then
                    AddLog("Il faut traiter ce fichier car l'extension est '" & strExtSaisie & "'")
                    isConditionRemplie = True
                Else
                    AddLog("L'extension du fichier '" & strExtFichierATraiter & "' diffère de l'extension à trouver pour effectuer cette action : '" & strExtSaisie & "'")
                End If
            End If

            If Not isConditionRemplie Then
                If action.Parcours_chkNomCommence AndAlso Not String.IsNullOrEmpty(action.Parcours_txtNomCommence) Then
                    Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)
                    If fic.ToLower.StartsWith(action.Parcours_txtNomCommence.ToLower) Then
                        AddLog("Il faut traiter le fichier '" & fic.ToUpper & "' car il commence par '" & action.Parcours_txtNomCommence.ToUpper & "'")
                        isConditionRemplie = True
                    Else
                        AddLog("Le nom du fichier '" & fic.ToUpper & "' ne commence pas par '" & action.Parcours_txtNomCommence.ToUpper & "'")
                    End If
                End If
            End If

            If Not isConditionRemplie Then
                If action.Parcours_chkNomContient AndAlso Not String.IsNullOrEmpty(action.Parcours_txtNomContient) Then
                    Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)
                    If fic.ToLower.Contains(action.Parcours_txtNomContient.ToLower) Then
                        AddLog("Il faut traiter le fichier '" & fic.ToUpper & "' car il contient '" & action.Parcours_txtNomContient.ToUpper & "'")
                        isConditionRemplie = True
                    Else
                        AddLog("Le nom du fichier '" & fic.ToUpper & "' ne contient pas '" & action.Parcours_txtNomContient.ToUpper & "'")
                    End If
                End If
            End If

            If Not isConditionRemplie Then
                If action.Parcours_chkNomTermine AndAlso Not String.IsNullOrEmpty(action.Parcours_txtNomTermine) Then
                    Dim fic As String = System.IO.Path.GetFileName(CheminCompletFichier)
                    If fic.ToLower.EndsWith(action.Parcours_txtNomTermine.ToLower) Then
                        AddLog("Il faut traiter le fichier '" & fic.ToUpper & "' car il se termine par '" & action.Parcours_txtNomTermine.ToUpper & "'")
                        isConditionRemplie = True
                    Else
                        AddLog("Le nom du fichier '" & fic.ToUpper & "' ne contient pas '" & action.Parcours_txtNomTermine.ToUpper & "'")
                    End If
                End If
            End If


            If Not isConditionRemplie Then
                AddLog("Aucune condition remplie, l'action ne se lancera pas pour le fichier " & System.IO.Path.GetFileName(CheminCompletFichier))
                isActionEffectuee = False
                Exit Sub
            End If

            ' Each grid row holds one serialized ElementsFormParcoursFichier in column 0. Each row
            ' routes the same input independently, so one input can feed several outputs.
            Dim dt As DataTable = DeserializeStringToDatatable(action.Parcours_dgv)

            If (dt Is Nothing) OrElse (dt.Rows.Count = 0) Then
                Throw New Exception("Aucune action de parcours de fichier trouvée")
            End If

            For Each row As DataRow In dt.Rows
                Dim strDataElementsForm As String = TransformeCStr(row(0), False)
                Dim elts As ElementsFormParcoursFichier = DeserializeXMLToObject(strDataElementsForm, GetType(ElementsFormParcoursFichier))

                Dim chkExtensionDestination As Boolean = elts.chkExtensionDestination
                Dim chkNomFichierDestination As Boolean = elts.chkNomFichierDestination
                Dim txtExtensionDestination As String = elts.txtExtensionDestination

                Dim strExtensionDestination As String = System.IO.Path.GetExtension(CheminCompletFichier)
                If chkExtensionDestination AndAlso Not String.IsNullOrEmpty(txtExtensionDestination) Then
                    strExtensionDestination = txtExtensionDestination
                End If

                Dim strNomFichierDestination As String = System.IO.Path.GetFileNameWithoutExtension(CheminCompletFichier)
                If chkNomFichierDestination AndAlso Not String.IsNullOrEmpty(elts.txtNomFichierDestination) Then
                    strNomFichierDestination = elts.txtNomFichierDestination
                End If

                ' Si XML : analyse du fichier, récupération des IBAN et comparaison à la liste
                ' Si CFONB : lecture du n° de compte de chaque ligne et comparaison à la liste

                Dim dicFichiers As New Dictionary(Of String, List(Of String))

                If (isXML(CheminCompletFichier)) Then
                    DecoupageXml_ParcoursFichiers(CheminCompletFichier, dicFichiers, strExtensionDestination, elts, strNomFichierDestination)
                Else
                    DecoupageCFONB_ParcoursFichier(CheminCompletFichier, dicFichiers, strExtensionDestination, elts, strNomFichierDestination)
                End If

                If (Not dicFichiers Is Nothing) AndAlso (dicFichiers.Count > 0) Then
                    For Each fichier As KeyValuePair(Of String, List(Of String)) In dicFichiers
                        ' When neither append nor overwrite is selected, nothing is written for
                        ' this row, yet the action is still reported as done below.
                        If (elts.rbEcrireALaSuite = True) Then
                            ' écriture à la suite
                            AddLog("Ecriture à la suite du fichier " & fichier.Key & " ...")
                            Try
                                Using sw As New StreamWriter(fichier.Key, True, Encoding.GetEncoding(1252))
                                    For Each ligne As String In fichier.Value
                                        sw.WriteLine(ligne)
                                    Next
                                End Using
                                AddLog("Ecriture à la suite du fichier " & fichier.Key & " terminée avec succès")
                            Catch ex As Exception
                                AddLog("Erreur lors de l'écriture à la suite du fichier " & fichier.Key & " : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                                ' Rethrowing ends every remaining row and skips the deletion of
                                ' the original. The outer handler then reports the action as not
                                ' done.
                                Throw
                            End Try
                        ElseIf (elts.rbEcraserFichierExistant = True) Then
                            ' écriture
                            AddLog("Ecriture (avec écrasement) du fichier " & fichier.Key & " ...")
                            Try
                                Using sw As New StreamWriter(fichier.Key, False, Encoding.GetEncoding(1252))
                                    For Each ligne As String In fichier.Value
                                        sw.WriteLine(ligne)
                                    Next
                                End Using
                                AddLog("Ecriture avec écrasement du fichier " & fichier.Key & " terminée avec succès")
                            Catch ex As Exception
                                AddLog("Erreur lors de l'écriture avec écrasement du fichier " & fichier.Key & " : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                                Throw
                            End Try
                        End If
                    Next
                    ' The action counts as done once any row has produced at least one entry.
                    isActionEffectuee = True
                End If
            Next

            ' The original is deleted only after every row has been processed without a write
            ' error. A failed delete is rethrown, which also clears the action flag.
            If action.Parcours_chkConserverFichierOrigine Then
                AddLog("Conservation du fichier d'origine " & CheminCompletFichier)
            Else
                AddLog("Tentative de suppression du fichier d'origine '" & CheminCompletFichier & "' ...")
                Try
                    File.Delete(CheminCompletFichier)
                Catch ex As Exception
                    AddLog("Impossible de supprimer le fichier '" & CheminCompletFichier & "' : " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
                    Throw
                End Try
            End If

        Catch ex As Exception
            AddLog("TraitementPartiePersonnalisee_ParcoursFichier > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            isActionEffectuee = False
        End Try

    End Sub

    ''' <summary>
    ''' NomListePP is trimmed before the Try, so a Nothing argument throws to the caller. After that
    ''' point, a failure returns Nothing and an empty store returns an empty list.
    ''' </summary>
    Public Function GetListeCompteFromNomListe(NomListePP As String) As List(Of String)
        NomListePP = NomListePP.Trim

        Dim listeDonneesLignesComptePourDecoupageXML As New List(Of String)

        Dim dsListeCompte As New DataSet
        Try

            Dim dtListeCompte As New DataTable() With {.TableName = "dtListeCompte"}

            Dim fichierIni As New FileIni
            ' This reads the value SauvegarderListeCompte writes under the same key: base64 of the
            ' list table's XML.
            Dim strDatatable As String = fichierIni.Read("dtListeCompte", "")

            If Not String.IsNullOrEmpty(strDatatable) Then
                Using sR As MemoryStream = GenerateStreamFromStringB64(strDatatable)
                    dsListeCompte.ReadXml(sR)
                    dtListeCompte = dsListeCompte.Tables(0)
                End Using
            End If

            If (dtListeCompte Is Nothing) OrElse (dtListeCompte.Rows.Count = 0) Then Return listeDonneesLignesComptePourDecoupageXML

            ' On cherche le nom et on récupère la liste des comptes 
            For Each row As DataRow In dtListeCompte.Rows

                Dim nomListeCourant As String = General.TransformeCStr(row("Nom"))

                ' Construction de liste temporaire
                Dim listeDonneesLignesComptePourDecoupageXMLTmp As New List(Of String)

                ' on lit la liste des comptes du nom de liste courant
                Using srCompteListe As New StringReader(General.TransformeCStr(row("Liste")))

                    ' on traite les lignes une à une 
                    Dim ligne As String = String.Empty

                    Do
                        ' on récupère à chaque passage la ligne suivante
                        ligne = srCompteListe.ReadLine()

                        ' Reading stops at the first empty line, so accounts typed after a blank
                        ' line are ignored. Entries are not trimmed, so a trailing space becomes
                        ' part of the match text.
                        If (ligne Is Nothing OrElse (String.IsNullOrEmpty(ligne) = True)) Then
                            ' cas de fin de liste "null" ou aucun compte saisi "StringEmpty"
                            Exit Do
                        Else

                            ' on ajoute le compte si pas déjà présent
                            If (listeDonneesLignesComptePourDecoupageXMLTmp.Contains(ligne) = False) Then
                                listeDonneesLignesComptePourDecoupageXMLTmp.Add(ligne)
                            End If

                        End If
                    Loop

                End Using

                ' si LISTE TROUVEE => on affecte
                If (nomListeCourant.Equals(NomListePP, StringComparison.CurrentCultureIgnoreCase) = True) Then

                    ' Every row whose trimmed name matches case-insensitively contributes its
                    ' accounts. Rows sharing a name are merged in table order, and duplicates
                    ' across rows are kept.
                    For Each l As String In listeDonneesLignesComptePourDecoupageXMLTmp

                        listeDonneesLignesComptePourDecoupageXML.Add(l)

                    Next

                End If

            Next

        Catch ex As Exception
            AddLog("GetListeCompteFromCbo > Erreur > " & ex.Message & ex.StackTrace, EnumLevelLog.Error)
            Return Nothing
        End Try

        Return listeDonneesLignesComptePourDecoupageXML
    End Function

    ''' <summary>
    ''' [&amp;NC] has no case here on purpose, so it survives for the per-account replacement done
    ''' by the callers. Replace is case-sensitive, so a token typed as "[&amp;jj]" is left as is.
    ''' </summary>
    Private Function GetNomFichierDestinationWithParametresDynamiques(NomFichier As String, ListeCompte As String, elts As ElementsFormParcoursFichier) As String
        ' Listing de tous les champs dynamiques supportés

        'Champs	    Description
        '[&JJ]	    Date (jj-mm-aaaa)
        '[&QQ]	    Date (quantième du jour)
        '[&J2]	    Date (aaaa-mm-jj)	
        '[&LC]	    Liste de compte	
        '[&NC]	    Numéro de compte	
        '[&ANNEE]	Date (aaaa)	
        '[&MOIS]	Date (mm)	
        '[&JOUR]	Date (jj)	

        Dim dicChampsDynamiques As Dictionary(Of String, String) = GetListeChampsDynamiques()

        For Each champ As KeyValuePair(Of String, String) In dicChampsDynamiques
            Select Case champ.Key.ToUpper()
                Case "[&QQ]"
                    ' The day of the year is not padded: day 9 gives "9" and day 123 gives "123".
                    NomFichier = NomFichier.Replace(champ.Key, CStr(DateTime.Today.DayOfYear))
                Case "[&JJ]"
                    NomFichier = NomFichier.Replace(champ.Key, DateTime.Today.ToString("dd-MM-yyyy"))
                Case "[&J2]"
                    NomFichier = NomFichier.Replace(champ.Key, DateTime.Today.ToString("yyyy-MM-dd"))
                Case "[&LC]"
                    NomFichier = NomFichier.Replace(champ.Key, ListeCompte)
                Case "[&ANNEE]"
                    NomFichier = NomFichier.Replace(champ.Key, DateTime.Today.ToString("yyyy"))
                Case "[&MOIS]"
                    NomFichier = NomFichier.Replace(champ.Key, DateTime.Today.ToString("MM"))
                Case "[&JOUR]"
                    NomFichier = NomFichier.Replace(champ.Key, DateTime.Today.ToString("dd"))
            End Select
        Next

        Return NomFichier
    End Function

    ''' <summary>
    ''' Permet de récupérer tous les champs dynamiques disponibles
    ''' </summary>
    ''' <returns>Dictionnaire type(key=champ, value=description)</returns>
    Public Function GetListeChampsDynamiques() As Dictionary(Of String, String)

        Dim dic As New Dictionary(Of String, String)
        With dic
            .Add("[&QQ]", "Date (quantième du jour)")
            .Add("[&JJ]", "Date (jj-mm-aaaa)")
            .Add("[&J2]", "Date (aaaa-mm-jj)")
            .Add("[&LC]", "Liste de compte")
            .Add("[&NC]", "Numéro de compte")
            .Add("[&ANNEE]", "Date (aaaa)")
            .Add("[&MOIS]", "Date (mm)")
            .Add("[&JOUR]", "Date (jj)")
        End With

        Return dic
    End Function

    ''' <summary>
    ''' Permet de savoir si le chemin entré par l'utilisateur est valide
    ''' </summary>
    ''' <param name="chemin"></param>
    ''' <returns></returns>
    Public Function IsCheminValide(chemin As String) As Boolean

        ' A UNC path is accepted with no further check. Otherwise the path must start with a drive
        ' letter, a colon and a backslash: "C:\Data" passes, "C:" fails. The rest must avoid
        ' invalid path characters and : / ? * ". A Nothing path throws.
        ' Off Windows, any absolute path of the platform is accepted.
        If Path.DirectorySeparatorChar <> "\"c Then Return Path.IsPathRooted(chemin)
        If chemin.StartsWith("\\") Then
            ' Le dossier est un chemin UNC
            Return True
        End If

        ' On vérifie les 3 premiers caractères.
        '   Cela suppose que l'on utilise le format suivant : LETTRE:\
        Dim refPath As String = If(chemin.Length > 3, chemin.Substring(0, 3), chemin)

        ' On vérifie que c'est bien une lettre suivie de deux points et d'une barre oblique inverse
        Dim regNoErrors As New Regex("^[a-zA-Z]:\\$")
        If (regNoErrors.IsMatch(refPath) = False) Then Return False

        ' Si la partie ci-dessus ne retourne pas d'erreurs, c'est que l'on a une structure correcte (syntaxiquement parlant)
        ' On vérifie que le reste du chemin ne comporte pas de caractères spéciaux
        Dim invalid = New String(System.IO.Path.GetInvalidPathChars())
        invalid = invalid + ":/?*"""

        Dim reg = New Regex("[" & Regex.Escape(invalid) & "]")
        If reg.IsMatch(chemin.Substring(3, chemin.Length - 3)) Then Return False
        Return True
    End Function

    Public Sub SauvegarderListeCompte(dtListeCompte As DataTable)
        If (String.IsNullOrEmpty(dtListeCompte.TableName)) Then dtListeCompte.TableName = "dtListeCompte"
        Dim buffer As String = String.Empty


        If (Not dtListeCompte Is Nothing) AndAlso (dtListeCompte.Rows.Count > 0) Then

            Dim byData As Byte() = Nothing

            Using ms As New MemoryStream()
                dtListeCompte.WriteXml(ms)
                byData = ms.ToArray()
            End Using
            ' Base64 keeps the multi-line XML on a single value. An empty table stores an empty
            ' string, which reads back as no lists at all.
            buffer = Convert.ToBase64String(byData)

        End If

        Dim fichierIni As New FileIni()
        fichierIni.Write("dtListeCompte", buffer)
    End Sub

    ''' <summary>
    ''' Removes the C0 control characters except tab, LF and CR, the only ones XML 1.0 allows in a
    ''' document.
    ''' </summary>
    Public Function RemoveSpecialCharacters(str As String) As String
        ' Pattern des caractères de contrôle à supprimer
        Dim regex_pattern As String = "[\x00-\x08\x0B\x0C\x0E-\x1F]"

        ' Remove special characters from a string
        Return Regex.Replace(str, regex_pattern, String.Empty, RegexOptions.Compiled)
    End Function

    ''' <summary>
    ''' Remplace les caractères interdits dans un nom de fichier (dont les séparateurs de dossier) par '_'
    ''' </summary>
    Private Function PartieNomFichier(valeur As String) As String
        ' GetInvalidFileNameChars includes both slash characters, so an account number or IBAN can
        ' never add a folder level. Example: "AB/12" becomes "AB_12". Empty or Nothing is returned
        ' unchanged.
        If String.IsNullOrEmpty(valeur) Then Return valeur
        Dim invalides() As Char = Path.GetInvalidFileNameChars()
        Dim caracteres() As Char = valeur.ToCharArray()
        For i As Integer = 0 To caracteres.Length - 1
            If Array.IndexOf(invalides, caracteres(i)) >= 0 Then caracteres(i) = "_"c
        Next
        Return New String(caracteres)
    End Function

End Module
