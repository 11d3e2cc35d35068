' The tests share the working folder's settings, log and status files and the two servers.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Helpers
    ' Shows the form as the program does, so that Load runs.
    Function LoadForm() As PushReplication
        ' The settings, log and my.ini are all read from the working folder, and the FixMyINI test
        ' moves it elsewhere, so it is reset to the test output folder before each form is made.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim form As New PushReplication()
        form.Show()
        Return form
    End Function

    ' Calls a control's own OnTick or OnValidated, which raises the event as Windows Forms does.
    Sub Raise(control As Object, method As String)
        ' Only non-public instance methods are searched, so the name must match a protected member
        ' such as OnTick; a misspelt name gives Nothing and Invoke then throws.
        control.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
    End Sub
End Module

Public Class FormTests

    <Fact>
    Public Sub StartShowsStoredNameAndDisablesButtonsWithoutName()
        ' Load enables buttons from the stored name: with a name, Start and the timer are on; with
        ' an empty name, the replication, upgrade and start buttons are off, but stop stays on.
        SetKundendatenbankName("kunde1")
        Using form = LoadForm()
            Assert.Equal("IntraSell Replication Manager, V. 2025.12.26", form.Text)
            Assert.Equal("kunde1", form.TextBoxKundennameDatenbank.Text)
            Assert.True(form.TimerRunner.Enabled)
            Assert.True(form.btnStart.Enabled)
        End Using

        SetKundendatenbankName("")
        Using form = LoadForm()
            Assert.False(form.ButtonPrepareReplication.Enabled)
            Assert.False(form.ButtonRunReplication.Enabled)
            Assert.False(form.btnUpgrade.Enabled)
            Assert.False(form.btnStart.Enabled)
            Assert.True(form.btnStopMySQL.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LeavingTheNameBoxStoresItLowercased()
        SetKundendatenbankName("")
        Using form = LoadForm()
            ' The box gets mixed case so that the check below shows that Validated stores the name
            ' lowercased under the key kundenname, enables Run and logs a confirmation.
            form.TextBoxKundennameDatenbank.Text = "Kunde2"
            Raise(form.TextBoxKundennameDatenbank, "OnValidated")
            Assert.Equal("kunde2", New ClassSettings().Read("kundenname"))
            Assert.True(form.ButtonRunReplication.Enabled)
            Assert.Contains("Kundenident gespeichert", form.TextBoxLog.Text)

            ' Validating an empty box turns Prepare off again, so clearing the name takes effect
            ' without reloading the form.
            form.TextBoxKundennameDatenbank.Text = ""
            Raise(form.TextBoxKundennameDatenbank, "OnValidated")
            Assert.False(form.ButtonPrepareReplication.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WriteLogReachesTheLogBoxAndTheLogFile()
        Using form = LoadForm()
            ' A new GUID makes the line unique, so finding the box text in the shared log file
            ' ties it to this call and not to an earlier run.
            WriteLog("Logzeile " & Guid.NewGuid().ToString())
            Dim line = form.TextBoxLog.Text
            Assert.EndsWith(vbCrLf, line)
            Assert.Contains(line, File.ReadAllText("IntraSell.log"))
        End Using
    End Sub

End Class
