' Against the local server on 3306, brought up by the program's own Install and Start,
' and the talsavik.net stand-in on 3307 (stubs/talsavik/start.sh).
Public Class ServerTests

    ''' <summary>
    ''' A refused connection raises SocketException and counts as down; any other exception is not
    ''' caught and ends the test.
    ''' </summary>
    Private Shared Function Answers(port As Integer) As Boolean
        Try
            Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Polls every half second, up to 60 times (about 30 seconds), then asserts once more, so a
    ''' timeout fails with the expected and actual state.
    ''' </summary>
    Private Shared Sub WaitFor(port As Integer, up As Boolean)
        For i = 1 To 60
            If Answers(port) = up Then Return
            Threading.Thread.Sleep(500)
        Next
        Assert.Equal(up, Answers(port))
    End Sub

    Private Shared ReadOnly Property DataDir As String
        Get
            ' Takes the first line that starts exactly with datadir= and drops those 8 characters;
            ' a line written as datadir = value would not match, and First would then throw.
            Return File.ReadAllLines("my.ini").First(Function(l) l.StartsWith("datadir=")).Substring(8)
        End Get
    End Property

    ' Brings the local server up with the binary log, as Prepare leaves my.ini for the next start.
    Private Shared Sub EnsureLocalServer()
        ' The working folder and the name testkunde are set before the port check, so even when
        ' the server is already up, later steps find the settings they expect.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        SetKundendatenbankName("testkunde")
        If Answers(3306) Then Return
        ' FixMyINI must run before Start, because the server reads log-bin and server-id only when
        ' it starts.
        FixMyINI()
        ' The mysql folder is missing only on a first install or after the data folder was
        ' deleted; Upgrade then builds it.
        If Not Directory.Exists(DataDir & "/mysql") Then Upgrade()
        MySQLUpgrade.Start()
        WaitFor(3306, True)
    End Sub

    Private Shared Sub StopLocalServer()
        ' KillMySQL waits for its batch, but the port can still answer for a while, so the wait
        ' checks that it really closes.
        KillMySQL()
        WaitFor(3306, False)
    End Sub

    Private Shared Sub CreateTestTable()
        ' The database name is removed from the connection string so the connection opens before
        ' intrasell_daten_2 exists; this works only if the string holds that exact text.
        Using conn As New MySqlConnection(getLocalConnString().Replace("Database=intrasell_daten_2;", ""))
            conn.Open()
            ' Both statements use IF NOT EXISTS, so tests can call this again and again, and
            ' earlier rows stay in place.
            Call New MySqlCommand("CREATE DATABASE IF NOT EXISTS intrasell_daten_2; CREATE TABLE IF NOT EXISTS intrasell_daten_2.testrows (name VARCHAR(50))", conn).ExecuteNonQuery()
        End Using
    End Sub

    ' Writes a row with intrasell_daten_2 in use, as the IntraSell program writes.
    Private Shared Sub WriteRow(name As String)
        Using conn As New MySqlConnection(getLocalConnString())
            conn.Open()
            ' The unqualified table name resolves through the connection's default database,
            ' intrasell_daten_2.
            Dim cmd As New MySqlCommand("INSERT INTO testrows VALUES (@name)", conn)
            cmd.Parameters.AddWithValue("@name", name)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Counts rows with the given name on the remote server; each test writes its own name, so the
    ''' count shows whether that test's row arrived.
    ''' </summary>
    Private Shared Function TalsavikRows(name As String) As Long
        Using conn As New MySqlConnection(GetTalsavikConnString())
            conn.Open()
            Dim cmd As New MySqlCommand("SELECT COUNT(*) FROM testrows WHERE name = @name", conn)
            cmd.Parameters.AddWithValue("@name", name)
            Return CLng(cmd.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub InstallMakesTheDataDirectoryWithRootsPassword()
        ' The server is brought up and then stopped so that no running server holds the data
        ' folder when it is deleted.
        EnsureLocalServer()
        StopLocalServer()
        Directory.Delete(DataDir, True)
        Using form = LoadForm()
            ' The click runs the program's install; the form is disposed before the data folder is
            ' checked.
            form.btnUpgrade.PerformClick()
        End Using
        Assert.True(Directory.Exists(DataDir & "/mysql"))

        ' Root logs in over TCP with the password of getLocalConnString.
        EnsureLocalServer()
        ' This recreates the test database that the deletion removed, for the tests that follow.
        CreateTestTable()
    End Sub

    <Fact>
    Public Sub StartAndStopTheLocalServerOnly()
        EnsureLocalServer()
        Using form = LoadForm()
            ' Stopping through the form must leave port 3307 answering, so only the local server
            ' is stopped.
            form.btnStopMySQL.PerformClick()
            WaitFor(3306, False)
            Assert.True(Answers(3307))

            form.btnStart.PerformClick()
            WaitFor(3306, True)
        End Using
    End Sub

    <Fact>
    Public Sub FixMyINIAddsTheReplicationSettingsOnce()
        ' A fresh temporary folder gets a copy of my.ini, so the real file is left alone.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "my.ini"), Path.Combine(folder, "my.ini"))
        ' An appended [client] section marks where the text to check ends, and it must stay free
        ' of the added lines.
        File.AppendAllText(Path.Combine(folder, "my.ini"), "[client]" & vbLf)
        Environment.CurrentDirectory = folder
        Try
            FixMyINI()
            Dim fixedIni = File.ReadAllText("my.ini")
            Dim mysqld = fixedIni.Substring(0, fixedIni.IndexOf("[client]"))
            ' There must be exactly one log-bin line: FixMyINI turns underscores into dashes when
            ' it reads keys, so an existing log_bin is not added a second time.
            Assert.Single(Text.RegularExpressions.Regex.Matches(mysqld, "^log-bin", Text.RegularExpressions.RegexOptions.Multiline))
            Assert.Contains("server-id=2", mysqld)

            ' The second call finds both keys and writes nothing, so the file text must be
            ' unchanged.
            FixMyINI()
            Assert.Equal(fixedIni, File.ReadAllText("my.ini"))
        Finally
            ' The working folder is restored before the delete, so later tests find my.ini and the
            ' settings file again.
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub PrepareExportsTheDatabaseAndRedirectsTheReplica()
        EnsureLocalServer()
        CreateTestTable()
        WriteRow("prepare")
        ' The status file is deleted so that the check below shows Prepare writes it anew.
        File.Delete("lastSuccessfullSendPosition.txt")
        Using form = LoadForm()
            form.ButtonPrepareReplication.PerformClick()
            ' The log must show the masked password and must never contain the text testkundexxx.
            Assert.Contains("MASTER_PASSWORD = '***'", form.TextBoxLog.Text)
            Assert.DoesNotContain("testkundexxx", form.TextBoxLog.Text)
        End Using

        Assert.True(TalsavikRows("prepare") > 0)
        ' Right after Prepare, the status holds the current log file at position 4, where the
        ' first event follows the binary log file's 4-byte header.
        Assert.Equal(GetCurrentMasterPosition().File & ":4", File.ReadAllText("lastSuccessfullSendPosition.txt"))
        Using conn As New MySqlConnection(getLocalConnString())
            conn.Open()
            ' SHOW SLAVE STATUS returns a row only once a replica has been set up; its host and
            ' user show where Prepare pointed it.
            Using rd = New MySqlCommand("SHOW SLAVE STATUS", conn).ExecuteReader()
                Assert.True(rd.Read())
                Assert.Equal("talsavik.net", rd("Master_Host"))
                Assert.Equal("testkunde", rd("Master_User"))
            End Using
        End Using

        ' A customer with an own password in the setting: the export and the replica use it.
        Using conn As New MySqlConnection(New MySqlConnectionStringBuilder(GetTalsavikConnString()) With {.Database = ""}.ConnectionString)
            conn.Open()
            ' CREATE OR REPLACE USER resets the password on every run, so reruns keep matching the
            ' setting.
            Dim cmd As New MySqlCommand("CREATE DATABASE IF NOT EXISTS intrasell_daten_kunde2; CREATE OR REPLACE USER kunde2 IDENTIFIED BY @password; GRANT ALL ON intrasell_daten_kunde2.* TO kunde2", conn)
            cmd.Parameters.AddWithValue("@password", "geheim")
            cmd.ExecuteNonQuery()
        End Using
        SetKundendatenbankName("kunde2")
        Call New ClassSettings().Write("kundenpasswort", "geheim")
        Try
            WriteRow("own password")
            PrepareReplication()
            Assert.True(TalsavikRows("own password") > 0)
            Assert.Contains("geheim", File.ReadAllLines(DataDir & "/master.info"))
        Finally
            ' Deleting the settings file drops both kundenname and kundenpasswort; the next
            ' EnsureLocalServer writes testkunde back.
            File.Delete("IntraSell.settings")
        End Try
    End Sub

    <Fact>
    Public Sub RunPushesNewRowsAndKeepsThePositionWhenNothingIsNew()
        EnsureLocalServer()
        CreateTestTable()
        ' Prepare sets the sent position first, so only the row written after it is new for Run.
        PrepareReplication()
        WriteRow("run")
        Using form = LoadForm()
            form.ButtonRunReplication.PerformClick()
            Assert.Equal(1L, TalsavikRows("run"))
            Dim pos = GetCurrentMasterPosition()
            ' After a successful push, the status file holds file:position equal to the server's
            ' current master position.
            Assert.Equal(pos.File & ":" & pos.Position, File.ReadAllText("lastSuccessfullSendPosition.txt"))

            ' With the batch deleted and no new events, a second Run must neither recreate it nor
            ' change the status, so an unchanged position means no push.
            File.Delete("replicate_.bat")
            form.ButtonRunReplication.PerformClick()
            Assert.False(File.Exists("replicate_.bat"))
            Assert.Equal(pos.File & ":" & pos.Position, File.ReadAllText("lastSuccessfullSendPosition.txt"))

            ' The restarted server writes a new log file; the rest of the old one is pushed too.
            WriteRow("before restart")
            StopLocalServer()
            EnsureLocalServer()
            ' The push must go from the stored position in the old log file through to the new
            ' file, so the row arrives exactly once.
            form.ButtonRunReplication.PerformClick()
            Assert.Equal(1L, TalsavikRows("before restart"))
        End Using

        ' A push that talsavik.net refuses moves the status on only when a later one succeeds.
        WriteRow("refused")
        ' Under an unknown customer name, the push is refused and RunReplication throws; after
        ' switching back, the retry starts from the unchanged status and brings the row across
        ' once.
        SetKundendatenbankName("unbekannt")
        Assert.ThrowsAny(Of Exception)(Function() RunReplication())
        SetKundendatenbankName("testkunde")
        RunReplication()
        Assert.Equal(1L, TalsavikRows("refused"))
    End Sub

    <Fact>
    Public Sub TimerPushesWaitsAndFailsAfterFourFailedTicks()
        EnsureLocalServer()
        CreateTestTable()
        PrepareReplication()
        Using form = LoadForm()
            WriteRow("timer")
            ' A tick with a new row pushes it and shows the new position in green.
            Raise(form.TimerRunner, "OnTick")
            Assert.Equal("Pos " & GetCurrentMasterPosition().Position, form.LabelStatus.Text)
            Assert.Equal(Color.Green, form.LabelStatus.ForeColor)

            ' A second tick with nothing new shows the waiting text instead of a position.
            Raise(form.TimerRunner, "OnTick")
            Assert.Equal("Wartet auf Änderungen", form.LabelStatus.Text)

            StopLocalServer()
            ' All four ticks run while the local server is down, so every one of them fails.
            For i = 1 To 4
                Raise(form.TimerRunner, "OnTick")
            Next
            ' The restarted server writes a new log file, so a push would follow if the tick ran one.
            EnsureLocalServer()
            File.Delete("replicate_.bat")
            ' The fifth tick runs with the server back up and a push due, yet it shows FAILED in
            ' red and writes no batch file, so four failed ticks stop the timer from pushing.
            Raise(form.TimerRunner, "OnTick")
            Assert.Equal("FAILED", form.LabelStatus.Text)
            Assert.Equal(Color.Red, form.LabelStatus.ForeColor)
            Assert.False(File.Exists("replicate_.bat"))
        End Using
    End Sub

End Class
