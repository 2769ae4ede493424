Imports System.Reflection
Imports System.Windows.Forms
Imports ScriptPostTeletran
Imports ScriptPostTeletran.FormAjoutPerso
Imports ScriptPostTeletran.FormParcoursFichier

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' ScriptPostTeletran's jobs through its own code. Settings go to the program's fixed
''' ScriptPostTeletran.ini beside the exe (the test output folder), rewritten by each test; each
''' test makes its sample files in folders of its own under essais/ there.
''' </summary>
Public Class ScriptPostTeletranTests
    ''' <summary>
    ''' Sample account numbers. GetNumeroCompte puts bank and branch in front of them, so CompteA
    ''' comes back as "3000400001" &amp; CompteA, and split files and [&amp;NC] names end with that
    ''' text.
    ''' </summary>
    Private Const CompteA As String = "00011112222"
    Private Const CompteB As String = "00033334444"
    ''' <summary>
    ''' Sample IBANs used as the statement Id and account IBAN in the camt files. Split camt parts
    ''' are named IBAN &amp; "_" &amp; original file name.
    ''' </summary>
    Private Const IbanA As String = "FR7630004000010001111222233"
    Private Const IbanB As String = "FR7630004000010003333444455"

    Private Shared Function NewDir() As String
        ' A random name gives each call a new empty folder, so Noms can assert an exact listing
        ' with no leftovers from other tests.
        Return Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(FileIni.Chemin), "essais", Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>Empties the settings file, then writes the given key/value pairs.</summary>
    Private Shared Sub Ini(ParamArray cles As String())
        ' Deleting the file first drops keys left by earlier tests. Arguments go in key, value
        ' pairs, and each Write rewrites the whole file, so the keys end up in the order given.
        File.Delete(FileIni.Chemin)
        For i = 0 To cles.Length - 1 Step 2
            Call New FileIni().Write(cles(i), cles(i + 1))
        Next
    End Sub

    Private Shared Function B64(s As String) As String
        ' Folder lists in the settings are stored this way: Base64 of the UTF-8 bytes of paths
        ' joined by "|".
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(s))
    End Function

    ''' <summary>A CFONB 120 record: bank 30004 at 3, branch 00001 at 12, account at 22.</summary>
    Private Shared Function Cfonb(code As String, compte As String) As String
        ' Trace for Cfonb("04", CompteA): 2 chars of code, 5 of bank, 4 spaces, 10 for "00001EUR2
        ' ", then the 11-digit account, which makes 32 chars padded with "0" up to 120.
        Return (code & "30004    00001EUR2 " & compte).PadRight(120, "0"c)
    End Function

    Private Shared Function FichierCfonb(dossier As String, nom As String) As String
        Dim f = Path.Combine(dossier, nom)
        ' Five records, three for CompteA (01, 04, 07) and two for CompteB (01, 07). Splitting by
        ' account should give a 3-line file and a 2-line file.
        File.WriteAllLines(f, {Cfonb("01", CompteA), Cfonb("04", CompteA), Cfonb("07", CompteA), Cfonb("01", CompteB), Cfonb("07", CompteB)})
        Return f
    End Function

    Private Shared Function FichierXml(dossier As String, nom As String, ParamArray ibans As String()) As String
        Dim f = Path.Combine(dossier, nom)
        ' A one-line camt.053 body with one Stmt per IBAN. With a single IBAN the file has one
        ' statement, and the mode-simple test expects such a file to stay whole.
        File.WriteAllText(f, "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<Document xmlns=""urn:iso:std:iso:20022:tech:xsd:camt.053.001.02""><BkToCstmrStmt><GrpHdr><MsgId>M1</MsgId></GrpHdr>" &
            String.Concat(ibans.Select(Function(iban) $"<Stmt><Id>{iban}</Id><Acct><Id><IBAN>{iban}</IBAN></Id></Acct></Stmt>")) & "</BkToCstmrStmt></Document>")
        Return f
    End Function

    Private Shared Function Noms(dossier As String) As String()
        ' The sorted names let assertions compare whole arrays whatever order the file system
        ' lists them in.
        Return Directory.GetFiles(dossier).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>Saves the rules as Form1 does: Base64 of the table dtActionsPersonnalisees.</summary>
    Private Shared Sub Regles(ParamArray actions As ElementsFormAjoutPerso())
        ' Each rule is one XML row in column InfoPerso. The whole table is written again under
        ' dtActionsPersonnalisees, so each call replaces every earlier rule.
        Dim dt As New DataTable("dtActionsPersonnalisees")
        dt.Columns.Add("InfoPerso")
        For Each a In actions
            dt.Rows.Add(General.SerializeObjectToXML(a, GetType(ElementsFormAjoutPerso)))
        Next
        Using ms As New MemoryStream()
            dt.WriteXml(ms)
            Call New FileIni().Write("dtActionsPersonnalisees", Convert.ToBase64String(ms.ToArray()))
        End Using
    End Sub

    ''' <summary>
    ''' One named list per call, with accounts joined by CRLF, saved through the program's own
    ''' routine. A later call replaces the earlier list.
    ''' </summary>
    Private Shared Sub ListeComptes(nom As String, ParamArray comptes As String())
        Dim dt As New DataTable("dtListeCompte")
        dt.Columns.Add("Nom")
        dt.Columns.Add("Liste")
        dt.Rows.Add(nom, String.Join(vbCrLf, comptes))
        General.SauvegarderListeCompte(dt)
    End Sub

    ''' <summary>A "parcours" rule on *.EXT files with one sub-rule, as FormAjoutPerso stores it.</summary>
    Private Shared Function RegleParcours(elts As ElementsFormParcoursFichier) As ElementsFormAjoutPerso
        ' The sub-rule table has one RawData column holding the dialog's XML. The outer rule picks
        ' files with extension EXT and keeps the original, so a test can run the same file several
        ' times.
        Dim dt As New DataTable()
        dt.Columns.Add("RawData")
        dt.Rows.Add(General.SerializeObjectToXML(elts, GetType(ElementsFormParcoursFichier)))
        Return New ElementsFormAjoutPerso With {.Global_rbActionParcoursFichier = True, .Parcours_chkExtension = True, .Parcours_txtExtension = "EXT",
            .Parcours_chkConserverFichierOrigine = True, .Parcours_dgv = General.SerializeDataTableToString(dt)}
    End Function

    Private Shared Function Appeler(objet As Object, methode As String, ParamArray args As Object()) As Object
        ' Calls a private instance method by name. With no arguments, Nothing is passed as the
        ' argument array, which Invoke accepts for a parameterless method.
        Return objet.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objet, If(args.Length = 0, Nothing, args))
    End Function

    Private Shared Function Ctl(frm As Form, nom As String) As Object
        ' Find searches nested containers too. Single fails the test if the name is missing or
        ' found twice.
        Return frm.Controls.Find(nom, True).Single()
    End Function

    Private Shared Function LignesRegles(frm As Form) As Integer
        ' Leaves out the grid's blank new-row line, so the count equals the number of stored
        ' rules.
        Return CType(Ctl(frm, "Perso_dgv"), DataGridView).Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
    End Function

    <Fact>
    Public Sub FileIniRendLaValeurEcriteEtLeDefautSeulementSiLaCleManque()
        Ini()
        ' 3000 two-byte letters plus "=" make 6001 bytes, and 6001 mod 3 = 1, so the Base64 ends
        ' in "==". This checks that only the first "=" on a line splits key from value.
        Dim long64 = B64(New String("é"c, 3000) & "=")
        Dim ecrit As New FileIni()
        ecrit.Write("vide", "")
        ecrit.Write("b64", long64)
        ecrit.Write("texte", "a=b é")
        ' The Boolean is converted to the text "False", as the last assertion shows.
        ecrit.Write("ModeSimple", False)
        Dim lu As New FileIni()
        Assert.Equal("", lu.Read("vide", "defaut"))
        Assert.Equal("defaut", lu.Read("absente", "defaut"))
        Assert.Equal(long64, lu.Read("b64", ""))
        Assert.Equal("a=b é", lu.Read("texte", ""))
        Assert.False(Parametres.IsModeSimpleActive)
        ecrit.Write("texte", "2")
        ' lu was created before this Write yet sees "2", because every Read reloads the file.
        Assert.Equal("2", lu.Read("texte", ""))
        ' Rewriting texte keeps its first place in the file, and the empty value is written as
        ' "vide=".
        Assert.Equal({"vide=", "b64=" & long64, "texte=2", "ModeSimple=False"}, File.ReadAllLines(FileIni.Chemin, Encoding.UTF8))
    End Sub

    <Fact>
    Public Sub NumeroDeCompteCfonbSelonLeTypeDEnregistrement()
        ' For record 04 the result is bank, branch and account joined together: "30004" & "00001"
        ' & CompteA.
        Assert.Equal("3000400001" & CompteA, General.GetNumeroCompte(Cfonb("04", CompteA)))
        ' Records 31/34/39: bank, branch, account at 22, 27 and 32, or at 78 when those are blank.
        Assert.Equal("3000400001" & CompteB, General.GetNumeroCompte(("31".PadRight(21) & "3000400001" & CompteB).PadRight(120)))
        ' PadRight(77) puts the bank at char 78, and the line is not padded to 120, so a shorter
        ' record still gives the number.
        Assert.Equal("3000400001" & CompteB, General.GetNumeroCompte("39".PadRight(77) & "3000400001" & CompteB))
    End Sub

    <Fact>
    Public Sub ModeSimpleDecoupeLesFichiersDeLArgumentParCompteEtParIban()
        Dim d = NewDir()
        Ini("Decoup_chkDecouperLesFichiers", "True")
        Dim cfonbFichier = FichierCfonb(d, "rel.EXT")
        Dim xml = FichierXml(d, "camt.EXT", IbanA, IbanB)
        Dim xmlUnReleve = FichierXml(d, "un.EXT", IbanA)
        ' An XML file that cannot be read is not split, so it is kept.
        Dim casse = Path.Combine(d, "casse.EXT")
        File.WriteAllText(casse, "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<Document>")
        Program.Main({cfonbFichier & "|" & xml & "|" & xmlUnReleve & "|" & casse})
        ' The split CFONB and two-statement camt originals are gone because keeping the original
        ' is off. The one-statement un.EXT and the unreadable casse.EXT are left under their own
        ' names.
        Assert.Equal({"casse.EXT", IbanA & "_camt.EXT", IbanB & "_camt.EXT", "rel_3000400001" & CompteA & ".EXT", "rel_3000400001" & CompteB & ".EXT", "un.EXT"}, Noms(d))
        Assert.Equal({Cfonb("01", CompteA), Cfonb("04", CompteA), Cfonb("07", CompteA)}, File.ReadAllLines(Path.Combine(d, "rel_3000400001" & CompteA & ".EXT")))
        Dim xa = File.ReadAllText(Path.Combine(d, IbanA & "_camt.EXT"))
        Assert.Contains("<IBAN>" & IbanA, xa)
        Assert.DoesNotContain(IbanB, xa)
        Assert.DoesNotContain(IbanA, File.ReadAllText(Path.Combine(d, IbanB & "_camt.EXT")))
        Assert.Contains(IbanA, File.ReadAllText(xmlUnReleve))
        ' A file read only once cleaned (Latin-1 text under a UTF-8 declaration) is kept as received.
        Ini("Decoup_chkDecouperLesFichiers", "True", "Decoup_ConserverFichierOrigine", "True")
        Dim latin = FichierXml(NewDir(), "latin.EXT", IbanA, IbanB)
        ' The text is rewritten in code page 1252 while the declaration still says UTF-8, so the
        ' "é" bytes are not valid UTF-8.
        File.WriteAllText(latin, File.ReadAllText(latin).Replace("M1", "Relevé"), Encoding.GetEncoding(1252))
        Dim recu = File.ReadAllBytes(latin)
        General.ExecuterActionsModeService(latin)
        Assert.Equal(recu, File.ReadAllBytes(latin))
        ' A UTF-8 camt's accented letters come out as UTF-8, split or not.
        Ini("Decoup_chkDecouperLesFichiers", "True")
        Dim dAccent = NewDir()
        For Each f In {FichierXml(dAccent, "deux.EXT", IbanA, IbanB), FichierXml(dAccent, "un.EXT", IbanA)}
            File.WriteAllText(f, File.ReadAllText(f).Replace("M1", "Relevé"))
            General.ExecuterActionsModeService(f)
        Next
        ' Three files: the two parts of deux.EXT plus un.EXT, which is not split. Each must still
        ' hold the accented MsgId.
        Assert.Equal(3, Directory.GetFiles(dAccent).Count(Function(f) File.ReadAllText(f).Contains("<MsgId>Relevé</MsgId>")))
    End Sub

    <Fact>
    Public Sub ModeSimpleDupliqueDansDeuxDossiersAvecUneNouvelleExtension()
        Dim d = NewDir(), d1 = NewDir(), d2 = NewDir()
        ' The lower-case "txt" comes out as ".TXT", and both target folders get a copy.
        Ini("Dupli_chkDupliquer", "True", "Dupli_chkModifierExtension", "True", "Dupli_txtExtension", "txt", "ModeSimple_listBoxFolders", B64(d1 & "|" & d2))
        Dim f = FichierCfonb(d, "rel.EXT")
        General.ExecuterActionsModeService(f)
        Assert.Equal(File.ReadAllBytes(f), File.ReadAllBytes(Path.Combine(d1, "rel.TXT")))
        Assert.Equal({"rel.TXT"}, Noms(d2))
        ' Splitting first removes the original (not kept); the received file is still duplicated.
        Ini("Decoup_chkDecouperLesFichiers", "True", "Dupli_chkDupliquer", "True", "ModeSimple_listBoxFolders", B64(d2))
        Dim recu = File.ReadAllBytes(f)
        ' The same file f is processed again with the new settings.
        General.ExecuterActionsModeService(f)
        Assert.False(File.Exists(f))
        Assert.Equal(recu, File.ReadAllBytes(Path.Combine(d2, "rel.EXT")))
    End Sub

    <Fact>
    Public Sub ModeSimpleLanceLeScriptSurLeFichier()
        Dim d = NewDir()
        Dim script = Path.Combine(d, "script.sh")
        ' The script writes its first argument into sortie.txt, so the test can check which path
        ' it was given. chmod makes it executable.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""recu $1"" > """ & Path.Combine(d, "sortie.txt") & """" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Ini("ModeSimple_chkExecuterScript", "True", "ModeSimple_txtCheminCompletScript", script, "Decoup_chkDecouperLesFichiers", "True")
        Dim f = FichierCfonb(d, "rel.EXT")
        General.ExecuterActionsModeService(f)
        Assert.Equal("recu " & f, File.ReadAllText(Path.Combine(d, "sortie.txt")).Trim())
        ' With the script option on, splitting was also set, yet no per-account files appear and
        ' rel.EXT stays in place.
        Assert.Equal({"rel.EXT", "script.sh", "sortie.txt"}, Noms(d))
    End Sub

    <Fact>
    Public Sub ReglesGlobalesCopientRenommentPuisDecoupentLeCodaEtDeplacent()
        Dim d = NewDir(), copie = NewDir(), dest = NewDir()
        Ini()
        ' The rule "starts with EXTRAITS" matches "extraits.COD", so the comparison ignores case.
        Regles(New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "Le fichier commence par", .txtCondition = "EXTRAITS",
                   .chkRenommerFichierSansExtension = True, .txtRenommageSansExtension = "copie", .rbAction = "Dupliquer", .rtbDossiers = copie, .chkConserverFichierOrigine = True},
               New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "cod",
                   .chkDecoupage = True, .Globales_TypeFichierADecouper = ElementsFormAjoutPerso.EnumTypeDecoupage.CODA, .chkRenommerFichierSansExtension = True,
                   .txtRenommageSansExtension = "coda_[&ANNEE]", .chkRenommerExtension = True, .txtRenommageExtension = "txt", .rbAction = "Déplacer", .rtbDossiers = dest})
        Dim f = Path.Combine(d, "extraits.COD")
        File.WriteAllLines(f, {"0 en-tete 1", "2 mouvement 1", "9 fin 1", "0 en-tete 2", "9 fin 2"})
        General.ExecuterActionsModeService(f)
        Assert.Equal({"copie.COD"}, Noms(copie))
        Assert.Equal({"copie.COD"}, Noms(d))
        ' [&ANNEE] becomes the current year, and parts are numbered _001, _002 in file order with
        ' the new extension in upper case.
        Dim nom = "coda_" & Date.Today.Year
        ' Each CODA part runs from a "0" record to the next "9" record: the 5 lines split into 3
        ' and 2.
        Assert.Equal({"0 en-tete 1", "2 mouvement 1", "9 fin 1"}, File.ReadAllLines(Path.Combine(dest, nom & "_001.TXT")))
        Assert.Equal({"0 en-tete 2", "9 fin 2"}, File.ReadAllLines(Path.Combine(dest, nom & "_002.TXT")))
        Assert.Equal(2, Noms(dest).Length)
        ' A matched rule followed by a file-scan rule that does not match: simple mode stays off.
        Dim simple = NewDir()
        Ini("Dupli_chkDupliquer", "True", "ModeSimple_listBoxFolders", B64(simple))
        Regles(New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "COD",
                   .chkRenommerExtension = True, .txtRenommageExtension = "bis", .rbAction = "", .chkConserverFichierOrigine = True},
               RegleParcours(New ElementsFormParcoursFichier With {.cboListeComptes = "L1"}))
        ' The first rule matches and renames a kept copy to .BIS. The file-scan rule has no
        ' account list L1 to use, and the simple-mode duplicate folder stays empty.
        General.ExecuterActionsModeService(Path.Combine(d, "copie.COD"))
        Assert.Equal({"copie.BIS", "copie.COD"}, Noms(d))
        Assert.Empty(Noms(simple))
        ' A UTF-8 camt moved without split keeps its accented letters.
        Dim camt = FichierXml(NewDir(), "camt.EXT", IbanA)
        File.WriteAllText(camt, File.ReadAllText(camt).Replace("M1", "Relevé"))
        Regles(New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "EXT", .rbAction = "Déplacer", .rtbDossiers = dest})
        General.ExecuterActionsModeService(camt)
        Assert.Contains("<MsgId>Relevé</MsgId>", File.ReadAllText(Path.Combine(dest, "camt.EXT")))
    End Sub

    <Fact>
    Public Sub RegleParcoursEcritUnFichierParCompteDeLaListeALaSuiteOuEnEcrasant()
        Dim d = NewDir(), dest = NewDir()
        Ini()
        ' "99999" matches no record, and CompteB is not in the list, so only CompteA's file is
        ' written.
        ListeComptes("L1", CompteA, "99999")
        Dim elts As New ElementsFormParcoursFichier With {.cboListeComptes = "L1", .chkDossierDestination = True, .txtDossierDestination = dest, .chkNomFichierDestination = True,
            .txtNomFichierDestination = "cpt_[&NC]", .chkExtensionDestination = True, .txtExtensionDestination = ".TXT", .rbEcrireALaSuite = True}
        Regles(RegleParcours(elts))
        Dim f = FichierCfonb(d, "rel.EXT")
        General.ExecuterActionsModeService(f)
        General.ExecuterActionsModeService(f)
        Dim sortie = Path.Combine(dest, "cpt_3000400001" & CompteA & ".TXT")
        ' Two runs in append mode give 3 + 3 = 6 lines in the one output file.
        Assert.Equal(6, File.ReadAllLines(sortie).Length)
        Assert.Single(Noms(dest))
        elts.rbEcrireALaSuite = False
        elts.rbEcraserFichierExistant = True
        Regles(RegleParcours(elts))
        General.ExecuterActionsModeService(f)
        ' In overwrite mode, a third run leaves only this run's 3 lines.
        Assert.Equal({Cfonb("01", CompteA), Cfonb("04", CompteA), Cfonb("07", CompteA)}, File.ReadAllLines(sortie))
        ' Name box unchecked: the typed template is not used, the file keeps its name.
        elts.chkNomFichierDestination = False
        Regles(RegleParcours(elts))
        General.ExecuterActionsModeService(f)
        ' With the name box unticked, the base name rel is kept and the destination and extension
        ' still apply, which gives rel.TXT.
        Assert.Equal({Path.GetFileName(sortie), "rel.TXT"}, Noms(dest))
    End Sub

    <Fact>
    Public Sub FichierHorsDesReglesConserveHorodateDeplaceOuSupprime()
        Dim d = NewDir(), dest = NewDir()
        ' A condition on extension ZZZ, so rel.EXT never matches a rule and falls under the
        ' "divers" settings.
        Dim regle As New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "ZZZ", .chkRenommerExtension = True, .txtRenommageExtension = "X", .rbAction = ""}
        Dim f = FichierCfonb(d, "rel.EXT")
        Ini()
        Regles(regle)
        General.ExecuterActionsModeService(f)
        ' With empty "divers" settings, an unmatched file is left as it was.
        Assert.Equal({"rel.EXT"}, Noms(d))
        Ini("divers_rbNePasHorodaterNiSupprimer", "False", "divers_rbHorodaterFichier", "True", "divers_cbDeplacerDossier", "True", "divers_txtNouveauDossier", dest,
            "divers_cbModifierExtension", "True", "divers_txtNouvelleExtension", ".new")
        Regles(regle)
        General.ExecuterActionsModeService(f)
        Assert.Empty(Noms(d))
        ' The name gets "_", 8 digits, "_" and 6 digits, and ".new" becomes ".NEW", while the file
        ' moves to dest.
        Assert.Matches("^rel_\d{8}_\d{6}\.NEW$", Noms(dest).Single())
        Ini("divers_rbNePasHorodaterNiSupprimer", "False", "divers_rbSupprimerFichier", "True")
        Regles(regle)
        f = FichierCfonb(d, "rel.EXT")
        General.ExecuterActionsModeService(f)
        Assert.Empty(Noms(d))
    End Sub

    <Fact>
    Public Sub ScanDesDossiersTraiteLArborescenceSaufLesNomsAuSuffixe()
        Dim d = NewDir(), dest = NewDir()
        ' Files in sub-folders are scanned. deja_cut.EXT is skipped for its "_cut" suffix, and
        ' autre.TXT does not match *.EXT.
        FichierCfonb(Directory.CreateDirectory(Path.Combine(d, "sous")).FullName, "rel.EXT")
        FichierCfonb(d, "deja_cut.EXT")
        FichierCfonb(d, "autre.TXT")
        Ini("ScanFolder_lbListeDossiers", B64(d), "ScanFolder_txtExtensionToScan", "*.EXT", "ScanFolder_txtSuffixeFichiersDecoupes", "_cut",
            "Dupli_chkDupliquer", "True", "ModeSimple_listBoxFolders", B64(dest))
        Program.Main({"f"})
        Assert.Equal({"rel.EXT"}, Noms(dest))
        ' With no suffix set, no file is left out.
        Call New FileIni().Write("ScanFolder_txtSuffixeFichiersDecoupes", "")
        Program.Main({"f"})
        ' rel.EXT is duplicated again under the same name, so the listing grows by deja_cut.EXT
        ' only.
        Assert.Equal({"deja_cut.EXT", "rel.EXT"}, Noms(dest))
    End Sub

    <Fact>
    Public Sub FenetreDeParametrageEnregistreEtRemontreSesValeurs()
        ' Two destination folders. The delete click below removes the first, so only "/data/b" is
        ' saved.
        Ini("ModeSimple_listBoxFolders", B64("/data/a|/data/b"))
        ' The first rule (file scan) has no sub-rule table; the rules are all still listed.
        Regles(New ElementsFormAjoutPerso With {.Global_rbActionParcoursFichier = True, .Parcours_chkExtension = True, .Parcours_txtExtension = "EXT"},
               New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "EXT", .chkDecoupage = True, .rbAction = ""})
        Using frm As New Form1
            Appeler(frm, "ChargerForm")
            Assert.Equal(2, LignesRegles(frm))
            Ctl(frm, "Dupli_chkDupliquer").Checked = True
            Ctl(frm, "Decoup_chkModifierExtensionFichiersDecoupes").Checked = True
            Ctl(frm, "Decoup_txtExtension").Text = "txt"
            Ctl(frm, "ScanFolder_txtSuffixeFichiersDecoupes").Text = "_fin"
            Ctl(frm, "divers_rbSupprimerFichier").Checked = True
            ' The delete icon (column 5) of the first destination folder.
            Appeler(frm, "dataGridViewFolder_CellClick", Nothing, New DataGridViewCellEventArgs(5, 0))
            Appeler(frm, "Enregistrer")
        End Using
        Assert.Equal(B64("/data/b"), New FileIni().Read("ModeSimple_listBoxFolders", ""))
        Assert.Equal("txt", New FileIni().Read("Dupli_txtExtension", ""))
        ' Parametres reads back the saved choice of deleting files that match no rule.
        Assert.Equal(Parametres.EnumTypeActionFichierDansAucuneRegle.SupprimerFichier, Parametres.ParametresDivers.FichierEnDehorsDesReglesPersonnalisees.TypeActionFichierDansAucuneRegle)
        Using frm As New Form1
            Appeler(frm, "ChargerForm")
            Assert.True(Ctl(frm, "Dupli_chkDupliquer").Checked)
            Assert.Equal("txt", Ctl(frm, "Decoup_txtExtension").Text)
            Assert.Equal("_fin", Ctl(frm, "ScanFolder_txtSuffixeFichiersDecoupes").Text)
            Assert.True(Ctl(frm, "divers_rbSupprimerFichier").Checked)
            ' Both rules are still listed after save and reload, including the file-scan rule with
            ' no sub-rule table.
            Assert.Equal(2, LignesRegles(frm))
        End Using
    End Sub

    <Fact>
    Public Sub ListeDeComptesModifieeDansLaGrilleTrieeParNom()
        Ini()
        Dim dt As New DataTable("dtListeCompte")
        dt.Columns.Add("Nom")
        dt.Columns.Add("Liste")
        dt.Rows.Add("B", CompteB)
        dt.Rows.Add("A", CompteA)
        General.SauvegarderListeCompte(dt)
        Using frm As New Form1
            Appeler(frm, "ChargerForm")
            Dim grille As DataGridView = Ctl(frm, "ListeCompte_dgv")
            ' Once sorted by name, list "A" is shown first though it was added second, so the edit
            ' must follow the sorted row, not the insertion order.
            grille.Sort(grille.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            grille.CurrentCell = grille.Rows(0).Cells(0)
            ' The edit dialog, answered by a timer, opens on the list shown first once sorted.
            Dim ouverte As String = Nothing
            ' The edit dialog is modal and blocks the call, so a WinForms timer, which ticks on
            ' the UI thread during the modal loop, reads the dialog and saves it to close it.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   Dim dlg = Application.OpenForms.OfType(Of FormListeCompte)().Single()
                                   ouverte = Ctl(dlg, "txtNomListe").Text
                                   Appeler(dlg, "sbEnregistrer_Click", Nothing, Nothing)
                               End Sub
            t.Start()
            Appeler(frm, "ListeCompte_sbModifier_Click", Nothing, Nothing)
            Assert.Equal("A", ouverte)
        End Using
    End Sub

    <Fact>
    Public Sub DialoguesDeRegleRelisentLaRegleEtLaRendentDansTag()
        Dim dest = NewDir()
        ' FormAjoutDossier takes an absolute path of the platform only.
        Assert.True(General.IsCheminValide(dest))
        Assert.False(General.IsCheminValide("relatif"))
        Ini()
        ListeComptes("L1", CompteA)
        Dim elts As New ElementsFormParcoursFichier With {.cboListeComptes = "L1", .chkNomFichierDestination = True, .txtNomFichierDestination = "cpt_[&NC]",
            .chkExtensionDestination = True, .txtExtensionDestination = "txt", .rbEcrireALaSuite = True}
        Using frm As New FormParcoursFichier(General.SerializeObjectToXML(elts, GetType(ElementsFormParcoursFichier)))
            Appeler(frm, "sbEnregistrer_Click", Nothing, Nothing)
            Dim rendu As ElementsFormParcoursFichier = frm.Tag
            ' The extension "txt" comes back as ".txt", because the dialog adds the leading dot on
            ' save.
            Assert.Equal({"L1", "cpt_[&NC]", ".txt"}, {rendu.cboListeComptes, rendu.txtNomFichierDestination, rendu.txtExtensionDestination})
            Assert.True(rendu.rbEcrireALaSuite AndAlso rendu.chkNomFichierDestination AndAlso Not rendu.chkDossierDestination)
        End Using
        For Each regle In {RegleParcours(elts), New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "Le fichier contient", .txtCondition = "REL",
                            .chkRenommerExtension = True, .txtRenommageExtension = "TXT", .rbAction = "Déplacer", .rtbDossiers = dest}}
            Dim xml = General.SerializeObjectToXML(regle, GetType(ElementsFormAjoutPerso))
            Using frm As New FormAjoutPerso(xml)
                Appeler(frm, "sbEnregistrer_Click", Nothing, Nothing)
                ' Saving a reloaded rule unchanged must give back the same rule; the two are
                ' compared by their ToString text.
                Assert.Equal(regle.ToString(), frm.Tag.ToString())
            End Using
        Next
        ' A rule saved without folders reloads with none, so moving or copying still asks for one.
        Dim sansDossier As New ElementsFormAjoutPerso With {.Global_rbActionGlobalesSurFichier = True, .cboCondition = "L'extension est", .txtCondition = "EXT",
            .chkRenommerExtension = True, .txtRenommageExtension = "TXT", .rbAction = "", .rtbDossiers = ""}
        Using frm As New FormAjoutPerso(General.SerializeObjectToXML(sansDossier, GetType(ElementsFormAjoutPerso)))
            ' The folder list is empty, so FormAjoutPerso will ask for a folder before it accepts
            ' a move or copy.
            Assert.Empty(CType(Ctl(frm, "rtbDossiers"), ListBox).Items)
        End Using
    End Sub
End Class
