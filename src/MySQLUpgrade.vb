Module MySQLUpgrade

    ''' <summary>
    ''' Makes the data directory named in my.ini, with root holding the password of getLocalConnString.
    ''' </summary>
    Public Sub Upgrade()
        Shell("mysql_upgrade.bat", AppWinStyle.NormalFocus, True)
    End Sub

    Public Sub Start()
        Shell("mysql_start.bat", AppWinStyle.MinimizedNoFocus, False)
    End Sub

    Public Sub KillMySQL()
        Shell("mysql_stop.bat", AppWinStyle.MinimizedNoFocus, True)
    End Sub

    ''' <summary>
    ''' Adds the binary log and a server-id other than talsavik.net's (1) to the [mysqld] section
    ''' where they are missing. The server reads them at its next start.
    ''' </summary>
    Public Sub FixMyINI()
        Dim lines As New List(Of String)(IO.File.ReadAllLines("my.ini"))
        Dim section As Integer = lines.FindIndex(Function(l) l.Trim().ToLower() = "[mysqld]")
        Dim sectionEnd As Integer = lines.FindIndex(section + 1, Function(l) l.Trim().StartsWith("["))
        If sectionEnd < 0 Then sectionEnd = lines.Count

        Dim keys = lines.GetRange(section + 1, sectionEnd - section - 1).Select(Function(l) l.Split("="c)(0).Trim().Replace("_", "-").ToLower())
        Dim missing = {"log-bin=mysql-bin", "server-id=2"}.Where(Function(l) Not keys.Contains(l.Split("="c)(0))).ToList()
        If missing.Count > 0 Then
            lines.InsertRange(section + 1, missing)
            IO.File.WriteAllLines("my.ini", lines)
        End If
    End Sub

End Module
