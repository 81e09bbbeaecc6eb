''' <summary>TaskRunner started as a user starts it, with a Startup task that logs off.</summary>
Public Class ExitTests

    Public Sub New()
        ' xUnit builds a new instance of the class for every test, so AppData.Load runs again
        ' before each one.
        AppData.Load()
    End Sub

    <Fact>
    Public Sub LogOffTaskHandsTheChoiceToTRExitWhichEndsTheProgram()
        ' The program's own data folder, with the Startup "Log Off" task in its database.
        Dim sConfig As String = Path.Combine(Path.GetTempPath(), "trexit" & Guid.NewGuid().ToString("N"))
        ' The child process gets sConfig as XDG_CONFIG_HOME, and the test later reads its logs
        ' under this TaskRunner subfolder, so the copied database has to be placed here.
        Dim sData As String = Path.Combine(sConfig, "TaskRunner")
        Directory.CreateDirectory(sData)
        Dim db As New clsDB
        ' The order matters: empty tblTS, add the Bye task and its row, copy the whole database
        ' into sData with SQLite's VACUUM INTO, then empty tblTS again so the Bye row does not
        ' stay behind in the test's own database.
        db.RunSQL("DELETE FROM tblTS", True)
        db.ReSer(NewTask("Bye", "Log Off", "chkSU.Checked", True), "Tsk(Bye)", "Objs")
        db.RunSQL("INSERT INTO tblTS VALUES('Bye','Log Off','Startup, Run On Demand','On Demand','','')", True)
        db.RunSQL("VACUUM INTO '" & Path.Combine(sData, "TRunner.db") & "'", True)
        db.RunSQL("DELETE FROM tblTS", True)

        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' UseShellExecute must be False for the EnvironmentVariables settings below to reach the
        ' child.
        Dim psi As New ProcessStartInfo("mono", "TRunner.exe") With {.WorkingDirectory = sDir, .UseShellExecute = False}
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = sConfig
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            ' The test waits up to 60 s and kills a process that is still running before the
            ' assertion fails, so no stray TaskRunner is left behind.
            Dim bEnded As Boolean = p.WaitForExit(60000)
            If Not bEnded Then p.Kill()
            Assert.True(bEnded, "TaskRunner did not end")
        End Using
        Dim sLog As String = File.ReadAllText(Path.Combine(sData, "logs", "TskSch.log"))
        Assert.Contains("The Task: ""Bye"" was started by TaskRunner.", sLog)
        Assert.Contains("TRExit", File.ReadAllText(Path.Combine(sData, "logs", "ErrTrace.log")))
        ' The folder is removed only when every assertion above has passed.
        Directory.Delete(sConfig, True)
    End Sub
End Class
