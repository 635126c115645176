Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub ProgramStartsAndKeepsItsWindowOpen()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe")
        Using program As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            ' The program must still run after four seconds.
            Thread.Sleep(4000)
            Dim running As Boolean = Not program.HasExited
            ' It is killed before the assert, so no process is left behind when the test fails.
            If running Then program.Kill()
            ' ExitCode is read only when the program has exited.
            Assert.True(running, "the program ended at once with exit code " & If(running, 0, program.ExitCode))
        End Using
    End Sub
End Class
