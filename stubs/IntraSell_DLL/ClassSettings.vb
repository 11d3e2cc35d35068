' Stand-in for the maker's IntraSell_DLL.ClassSettings: key=value lines in a settings file in the working folder.
Public Class ClassSettings
    Private Const SettingsFile As String = "IntraSell.settings"

    Public Function Read(key As String) As String
        If Not File.Exists(SettingsFile) Then Return Nothing
        Dim line = File.ReadAllLines(SettingsFile).FirstOrDefault(Function(l) l.StartsWith(key & "="))
        Return line?.Substring(key.Length + 1)
    End Function

    Public Sub Write(key As String, value As String)
        Dim lines As New List(Of String)
        If File.Exists(SettingsFile) Then lines.AddRange(File.ReadAllLines(SettingsFile).Where(Function(l) Not l.StartsWith(key & "=")))
        lines.Add(key & "=" & value)
        File.WriteAllLines(SettingsFile, lines)
    End Sub
End Class
