' A Windows form that drives database replication. On load it enables a timer, shows the stored
' customer database name and sends lines logged by ModuleLog into the log text box. Buttons run
' the upgrade, start, prepare, run and stop steps by hand, and each timer tick runs replication on
' its own. The four action buttons stay disabled until a customer database name is stored. The
' errorsCnt counter, kept across ticks, halts the automatic runs after repeated failures.
Imports IntraSell_DLL

Public Class PushReplication
    ''' <summary>
    ''' Counts consecutive failed timer ticks; a tick that completes, with or without changes,
    ''' resets it to 0.
    ''' </summary>
    Dim errorsCnt = 0

    Private Sub PushReplication_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            TimerRunner.Enabled = True
            TextBoxKundennameDatenbank.Text = GetKundendatenbankName()
            ' Attached once at load, so every line raised through ModuleLog is appended to
            ' TextBoxLog for the form's lifetime.
            AddHandler ModuleLog.LogEvent, AddressOf LogEvent

            SetbuttonState()

        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Public Sub SetbuttonState()
        Try
            ' Reads the stored name rather than the text box, so the buttons reflect what was
            ' actually saved; btnStopMySQL is never disabled here.
            Dim valid = Not String.IsNullOrEmpty(GetKundendatenbankName())
            btnUpgrade.Enabled = valid
            btnStart.Enabled = valid
            ButtonPrepareReplication.Enabled = valid
            ButtonRunReplication.Enabled = valid

        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub LogEvent(logLine As String)
        ' Appends the text exactly as given with no separator, so callers must supply their own
        ' line breaks.
        TextBoxLog.Text += logLine
    End Sub


    Private Sub ButtonRunReplication_Click(sender As Object, e As EventArgs) Handles ButtonRunReplication.Click
        Try
            WriteLog("RunReplication")
            RunReplication()
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub ButtonPrepare_Click(sender As Object, e As EventArgs) Handles ButtonPrepareReplication.Click
        Try
            LogEvent("Prepare Start")
            Cursor.Current = Cursors.WaitCursor
            PrepareReplication()
            Cursor.Current = Cursors.Default
            LogEvent("Prepare Done")
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub TextBoxKundennameDatenbank_Validated(sender As Object, e As EventArgs) Handles TextBoxKundennameDatenbank.Validated
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The name is stored in lower case before the button state is re-read from storage.
            SetKundendatenbankName(TextBoxKundennameDatenbank.Text.ToLower())
            SetbuttonState()
            Cursor.Current = Cursors.Default
            LogEvent("Kundenident gespeichert")
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub btnUpgrade_Click(sender As Object, e As EventArgs) Handles btnUpgrade.Click
        Try
            LogEvent("Upgrade Start")
            Cursor.Current = Cursors.WaitCursor
            MySQLUpgrade.Upgrade()
            Cursor.Current = Cursors.Default
            LogEvent("Upgrade Done")
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Try
            LogEvent("MySql Start")
            Cursor.Current = Cursors.WaitCursor
            MySQLUpgrade.Start()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub

    Private Sub TimerRunner_Tick(sender As Object, e As EventArgs) Handles TimerRunner.Tick
        Try
            Cursor.Current = Cursors.WaitCursor
            LabelStatus.Text = "START"
            ' After four failing ticks in a row errorsCnt is 4. From then on every tick only shows
            ' FAILED, and because the reset sits in the other branch, replication is not retried.
            If (errorsCnt > 3) Then
                LabelStatus.Text = "FAILED"
                LabelStatus.ForeColor = Color.Red

            Else
                ' A True result shows the current master file and position in green and logs them;
                ' a False result shows the waiting status in orange.
                If RunReplication() Then
                    Dim pos = GetCurrentMasterPosition()
                    LabelStatus.Text = "Pos " + pos.Position
                    LabelStatus.ForeColor = Color.Green
                    TextBoxLog.Text += "File " + pos.File + " Pos " + pos.Position + vbCrLf
                Else
                    LabelStatus.Text = "Wartet auf Änderungen"
                    LabelStatus.ForeColor = Color.Orange
                End If
                errorsCnt = 0

            End If
        Catch ex As Exception
            HandleAppError(ex, Nothing, True)
            errorsCnt += 1

        Finally
            ' Runs whether or not the tick failed, so the wait cursor is always cleared.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnStopMySQL_Click(sender As Object, e As EventArgs) Handles btnStopMySQL.Click
        Try
            KillMySQL()
        Catch ex As Exception
            HandleAppError(ex, Nothing, False)
        End Try
    End Sub
End Class
