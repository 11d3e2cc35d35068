' Stand-in for Interaction.Shell, which under Mono can't start a .bat file (error 53): the batch
' file goes to /bin/sh. Compiled into the program only where $(OS) is not Windows_NT. After a wait it
' gives the batch's exit code.
Module MonoShell
    Function Shell(PathName As String, Style As AppWinStyle, Wait As Boolean) As Integer
        Dim batch As Process = Process.Start(New ProcessStartInfo("/bin/sh", PathName) With {.UseShellExecute = False})
        If Not Wait Then Return batch.Id
        batch.WaitForExit()
        Return batch.ExitCode
    End Function
End Module
