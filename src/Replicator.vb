Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Text.RegularExpressions

Module Replicator

    Private settings As New IntraSell_DLL.ClassSettings
    Private lastSuccessfullSendPosition As Integer = 4
    Private lastSuccessfullSendFile As String = ""


    Public Function getLocalConnString() As String
        Return "Server=localhost;Port=3306;User Id=root;password=YOUR_PASSWORD;Persist Security Info=True;Database=intrasell_daten_2;charset=utf8;"

    End Function

    Friend Function GetKundendatenbankName() As String
        Return settings.Read("kundenname")
    End Function

    Friend Function GetKundendatenbankPassword() As String
        ' The setting "kundenpasswort" holds the customer's own password; without it, kundenname
        ' "abc" gives the password "abcxxx".
        Return If(settings.Read("kundenpasswort"), settings.Read("kundenname") & "xxx")
    End Function

    Friend Sub SetKundendatenbankName(kundenname As String)
        settings.Write("kundenname", kundenname)

    End Sub

    Public Function GetTalsavikConnString() As String
        Dim s As String = "Server=talsavik.net;Port=3307;User Id=root;password=YOUR_PASSWORD;Persist Security Info=True;Database=intrasell_daten_testkunde;charset=utf8;"
        ' For example, kundenname "abc" gives the database intrasell_daten_abc.
        Return s.Replace("intrasell_daten_testkunde", "intrasell_daten_" & GetKundendatenbankName())
    End Function

    Public Sub PrepareReplication()
        IntraSell_DLL.ModuleLog.WriteLog("PrepareReplication")

        MySQLUpgrade.FixMyINI()

        If PrepareReplicationFileAndRun() <> 0 Then Throw New Exception("replicate_prepare_.bat failed")

        ' Saves the log file that the export's --flush-logs started, from position 4, before the
        ' slave is redirected.
        lastSuccessfullSendFile = GetCurrentMasterPosition().File
        lastSuccessfullSendPosition = 4
        WriteStatus()

        SetSlavesMasterAndStart()


    End Sub

    Private Function PrepareReplicationFileAndRun()

        Dim user As String = GetKundendatenbankName()
        Dim password As String = GetKundendatenbankPassword()

        Dim s As String = System.IO.File.ReadAllText("replicate_prepare.bat")
        s = s.Replace("%USERNAME%", user)
        s = s.Replace("%PASSWORD%", password)

        System.IO.File.WriteAllText("replicate_prepare_.bat", s)

        Return Shell("replicate_prepare_.bat", AppWinStyle.NormalFocus, True)

    End Function

    Public Function RunReplication()

        Dim masterPos As MasterPosition = GetCurrentMasterPosition()
        ReadStatus()
        Dim files As String = masterPos.File

        If lastSuccessfullSendFile <> masterPos.File Then
            ' A different log file: the rest of the stored file and the files after it are sent too.
            ' Where the stored file is no longer listed, sending restarts from the default 4.
            files = GetLogFiles(lastSuccessfullSendFile, masterPos.File)
            If files = masterPos.File Then lastSuccessfullSendPosition = 4
        End If

        ' If the position in the same file is equal or lower there is nothing new to send, so no
        ' batch runs.
        If files <> masterPos.File OrElse masterPos.Position > lastSuccessfullSendPosition Then

            If RunReplication(files, lastSuccessfullSendPosition, CInt(masterPos.Position)) <> 0 Then Throw New Exception("replicate_.bat failed")
            ' The status only moves forward after the batch has finished, because Shell waits for
            ' it, and only when Shell returns 0.
            lastSuccessfullSendPosition = CInt(masterPos.Position)
            lastSuccessfullSendFile = masterPos.File
            WriteStatus()
            Return True

        Else
            Return False

        End If


    End Function

    Private Sub WriteStatus()
        ' Stored as "file:position", for example "log.000002:1234". ReadStatus splits on ':', so a
        ' file name containing ':' would not read back.
        IO.File.WriteAllText("lastSuccessfullSendPosition.txt", lastSuccessfullSendFile & ":" & lastSuccessfullSendPosition)
    End Sub

    Public Function ReadStatus() As Integer

        ' Without a status file the in-memory values stay as they are, initially "" and 4.
        If IO.File.Exists("lastSuccessfullSendPosition.txt") Then
            Dim s() = IO.File.ReadAllText("lastSuccessfullSendPosition.txt").Split(":")
            lastSuccessfullSendFile = s(0)
            lastSuccessfullSendPosition = CInt(s(1))
        End If
        Return lastSuccessfullSendPosition

    End Function

    Private Function RunReplication(filename As String, startPos As Integer, endPos As Integer)

        Dim user As String = GetKundendatenbankName()
        Dim password As String = GetKundendatenbankPassword()

        Dim s As String = System.IO.File.ReadAllText("replicate.bat")
        s = s.Replace("%USERNAME%", user)
        s = s.Replace("%PASSWORD%", password)
        s = s.Replace("%REPL_FILE%", filename)
        ' The Integer is converted to its decimal text for String.Replace.
        s = s.Replace("%REPL_POS_START%", startPos)
        s = s.Replace("%REPL_POS_STOP%", endPos)

        System.IO.File.WriteAllText("replicate_.bat", s)

        Return Shell("replicate_.bat", AppWinStyle.MinimizedFocus, True)
    End Function

    Public Function GetCurrentMasterPosition() As MasterPosition
        Return GetCurrentMasterPosition(getLocalConnString)
    End Function

    Public Function GetCurrentMasterPosition(connString) As MasterPosition

        Using conn As New MySqlConnection
            conn.ConnectionString = connString
            conn.Open()
            Dim mySqlCommand As New MySqlCommand("show master status")
            mySqlCommand.Connection = conn
            Dim rd As MySqlDataReader = mySqlCommand.ExecuteReader()
            ' No row gives Nothing, and callers that read masterPos.File then throw.
            If rd.Read() Then
                Return New MasterPosition() With
                    {
                    .File = rd(0),
                    .Position = rd(1)
                    }
            Else
                Return Nothing
            End If
        End Using

    End Function

    ' The local binary log files from first to last, as "show binary logs" lists them, separated
    ' by spaces; only last where first is no longer listed.
    Private Function GetLogFiles(first As String, last As String) As String
        Dim files As String = ""
        Using conn As New MySqlConnection(getLocalConnString())
            conn.Open()
            Dim rd As MySqlDataReader = New MySqlCommand("show binary logs", conn).ExecuteReader()
            While rd.Read()
                If rd(0) = first OrElse files <> "" Then files &= rd(0) & " "
                If rd(0) = last Then Exit While
            End While
        End Using
        Return If(files = "", last, files.Trim())
    End Function

    Private Function HidePassword(connString As String) As String
        Dim builder As New MySqlConnectionStringBuilder(connString)
        builder.Password = "***"
        Return builder.ConnectionString
    End Function


    ''' <summary>
    ''' Redirects the slave server to the current master so that the replication can proceed.
    ''' 
    ''' You may need to discard the current database in order to achieve proper replication afterwards.
    ''' Empty the replication file on the master server before (otherwise database recreation will fail).
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetSlavesMasterAndStart()

        ' Failures are logged and passed on, so callers such as PrepareReplication know the slave
        ' was not redirected.
        Try

            Dim talsavikConn As String = GetTalsavikConnString()
            IntraSell_DLL.ModuleLog.WriteLog(HidePassword(talsavikConn))
            Dim masterPos As MasterPosition = GetCurrentMasterPosition(talsavikConn)

            Dim user As String = GetKundendatenbankName()
            Dim password As String = GetKundendatenbankPassword()

            Dim s As String = "
STOP SLAVE; 

CHANGE MASTER TO 
 MASTER_HOST = 'talsavik.net',
 MASTER_USER = 'testkunde',
 MASTER_PASSWORD = 'testkundexxx',
 MASTER_PORT = 3307,
 MASTER_LOG_FILE = 'master_log_name',
 MASTER_LOG_POS = master_log_pos;

-- CHANGE REPLICATION FILTER REPLICATE_DO_DB = (`intrasell_daten_2`, `kassa`);

-- CHANGE REPLICATION FILTER REPLICATE_REWRITE_DB = ((`intrasell_daten_testkunde`, `intrasell_daten_2`), (`kassa_testkunde`, `kassa`))

START SLAVE;
"
            ' The password goes first: replacing the name first would also turn 'testkundexxx'
            ' into the name plus "xxx", whatever GetKundendatenbankPassword gives.
            s = s.Replace("testkundexxx", MySqlHelper.EscapeString(If(password, "")))
            s = s.Replace("testkunde", MySqlHelper.EscapeString(If(user, "")))
            s = s.Replace("master_log_name", MySqlHelper.EscapeString(If(masterPos.File, "")))
            ' Goes in unquoted because MASTER_LOG_POS takes a number.
            s = s.Replace("master_log_pos", masterPos.Position)

            ' The pattern skips backslash-escaped quotes left by EscapeString, so the whole
            ' password is masked before logging.
            IntraSell_DLL.ModuleLog.WriteLog(Regex.Replace(s, "MASTER_PASSWORD = '(?:[^'\\]|\\.)*'", "MASTER_PASSWORD = '***'"))

            Using conn As New MySqlConnection
                conn.ConnectionString = getLocalConnString()
                IntraSell_DLL.ModuleLog.WriteLog(HidePassword(conn.ConnectionString))
                conn.Open()
                Dim mySqlCommand As New MySqlCommand(s)
                mySqlCommand.Connection = conn
                mySqlCommand.ExecuteScalar()
            End Using

        Catch ex As Exception

            IntraSell_DLL.ModuleLog.WriteLog(ex)
            Throw

        End Try

    End Sub




End Module
