' Lists the files of one folder, without subfolders, minus any extension found in two shared
' exclusion lists, and optionally keeps only names that match a wildcard or regular-expression
' pattern. InfoFolder parses a "path;pattern" configuration line and stores the file count found
' when it is built. The two lists are shared, mutable state, so editing skipExtensions changes the
' result of every later scan.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.IO.Directory

Public Class GlobalSettings
    Public Shared folders As New List(Of InfoFolder)
    Public Shared invalidExtensions As New List(Of String) From {".bak", ".exe", ".zip", ".7z", ".dll"}
    Public Shared skipExtensions As New List(Of String) From {}

    ''' <summary>
    ''' Rescans the folder on each call, so the count reflects the folder at that moment.
    ''' </summary>
    Public Shared Function GetNewFilesFromDirectory(folder As String, Optional pattern As String = "*.*") As Integer
        Return GetFilesFromDirectory(folder, pattern).Count
    End Function

    Public Shared Function GetFilesFromDirectory(folder As String, Optional pattern As String = "*.*") As List(Of String)
        Dim files As New List(Of String)
        ' A missing folder yields an empty list instead of an exception.
        If Not Exists(folder) Then Return files

        If pattern Is Nothing OrElse pattern.Length = 0 Then
            pattern = "*.*"
        Else
            pattern = pattern.ToLower
        End If

        For Each filename In Directory.GetFiles(folder)
            ' Extensions are lowercased with their dot before lookup, so ".BAK" is excluded, and
            ' list entries only match if written lowercase with a leading dot.
            Dim extension = Path.GetExtension(filename).ToLower
            If invalidExtensions.Contains(extension) Then Continue For
            If skipExtensions.Contains(extension) Then Continue For
            ' Only the exact text "*.*" bypasses matching; "*" alone still goes through
            ' CheckPatternFilename.
            If pattern.Equals("*.*") OrElse CheckPatternFilename(pattern, Path.GetFileName(filename)) Then
                files.Add(filename)
            End If
        Next

        Return files
    End Function

    Public Shared Function CheckPatternFilename(pattern As String, filename As String) As Boolean
        Dim regularExpression As New System.Text.RegularExpressions.Regex(Convert.ToString("^") & pattern & "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Every '*', the first character included, is widened to a run of characters excluding
        ' the listed punctuation. Otherwise the pattern is used as a regular expression as it stands.
        If pattern.IndexOf("*"c) >= 0 Then
            regularExpression = New System.Text.RegularExpressions.Regex("^" & pattern.Replace("*", "[^\%\/\\\&\?\,\'\;\:\!\-]*") & "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End If
        ' Example: "rapport*.txt" gives ^rapport[^...]*.txt$, which accepts "rapport_01.txt" but
        ' not "rapport-01.txt" because '-' is in the excluded set; the '.' stays an unescaped
        ' regex dot.
        Return regularExpression.IsMatch(filename)
    End Function

End Class
Public Class InfoFolder
    Public Property Path As String
    Public Property Name As String
    Public Property NbFiles As Integer
    Public Property Pattern As String

    Public Sub New(lineConfig As String)
        ' Empty pieces are dropped, so "C:\in;;*.txt" still gives the path and the pattern, while
        ' an empty line leaves no elements(0) and throws.
        Dim elements() As String = lineConfig.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        If Not Directory.Exists(elements(0)) Then
            Throw New Exception("Invalid folder path")
        End If
        Me.Path = elements(0)
        Me.Name = System.IO.Path.GetFileName(Me.Path)
        Me.Pattern = If(elements.Length > 1, elements(1), "*.*")

        ' NbFiles is a snapshot taken here and is not refreshed afterwards.
        Me.NbFiles = GlobalSettings.GetNewFilesFromDirectory(Me.Path, Me.Pattern)
    End Sub

    ''' <summary>
    ''' Takes the values as given, with no folder check and no scan.
    ''' </summary>
    Public Sub New(name As String, path As String, nb As Integer, Optional pattern As String = "*.*")
        Me.Path = path
        Me.Name = name
        Me.NbFiles = nb
        Me.Pattern = pattern
    End Sub

End Class
