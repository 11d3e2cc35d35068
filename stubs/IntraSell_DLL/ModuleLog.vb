' Stand-in for the maker's IntraSell_DLL.ModuleLog: a log file in the working folder, an event per line, and the error handler.
Public Module ModuleLog
    Public Event LogEvent(logLine As String)

    Public Sub WriteLog(text As String)
        Dim line = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & vbCrLf
        File.AppendAllText("IntraSell.log", line)
        RaiseEvent LogEvent(line)
    End Sub

    Public Sub WriteLog(ex As Exception)
        WriteLog(ex.ToString())
    End Sub

    ' The second argument is passed as Nothing by every caller; noMessageBox is True where no dialog may wait (the timer).
    Public Sub HandleAppError(ex As Exception, context As Object, noMessageBox As Boolean)
        WriteLog(ex)
        If Not noMessageBox Then System.Windows.Forms.MessageBox.Show(ex.Message, "IntraSell")
    End Sub
End Module
