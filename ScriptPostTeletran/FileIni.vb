Imports System.IO
Imports System.Text

''' <summary>
''' The settings file ScriptPostTeletran.ini beside the exe (this assembly's folder), one
''' "key=value" line per setting in UTF-8 (the value is everything after the first "="). Read
''' returns the stored text, an empty one included, and the default only when the key is absent.
''' Write rewrites the file at once.
''' </summary>
Public Class FileIni
    Public Shared ReadOnly Property Chemin As String = Path.Combine(Path.GetDirectoryName(GetType(FileIni).Assembly.Location), "ScriptPostTeletran.ini")

    Private Shared Function Charger() As Dictionary(Of String, String)
        Dim valeurs As New Dictionary(Of String, String)
        If File.Exists(Chemin) Then
            For Each ligne As String In File.ReadAllLines(Chemin, Encoding.UTF8)
                Dim i As Integer = ligne.IndexOf("="c)
                If i > 0 Then valeurs(ligne.Substring(0, i)) = ligne.Substring(i + 1)
            Next
        End If
        Return valeurs
    End Function

    Public Function Read(key As String, [default] As String) As String
        Dim valeur As String = Nothing
        Return If(Charger().TryGetValue(key, valeur), valeur, [default])
    End Function

    Public Sub Write(key As String, value As String)
        Dim valeurs As Dictionary(Of String, String) = Charger()
        valeurs(key) = If(value, "")
        File.WriteAllLines(Chemin, valeurs.Select(Function(kv) kv.Key & "=" & kv.Value), New UTF8Encoding(False))
    End Sub
End Class
