Imports System.Reflection
Imports System.Windows.Forms

''' <summary>The main window's timers and what a finished task reports.</summary>
Public Class NotificationTests

    Public Sub New()
        AppData.Load()
        myMain = New frmMain
        ' Reading Handle forces the form's window handle to be created without showing the form.
        Dim h As IntPtr = myMain.Handle
    End Sub

    Private Shared Sub Tick(ByVal sTimer As String)
        ' Timer handlers are private instance methods named after the timer plus "_Tick". Calling
        ' one through reflection runs it at once on the test thread, with no waiting for the
        ' timer's interval; a wrong name makes GetMethod return Nothing and Invoke then throws.
        GetType(frmMain).GetMethod(sTimer & "_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(myMain, {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SchedulerTimerStartsATaskInItsMinuteAndMovesNextRunOn()
        Dim db As New clsDB, ts As New clsTS
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' An hourly Daily task that runs touch on sOut, so the file appearing proves the task ran.
        Dim ht As Hashtable = NewTask("Hourly", "Run Executable/Open File", "cboSch.Text", "Daily", "cboDType.Text", "Hour(s)", "txtDaily.Text", "1",
                                      "roMeth.Text", "Run Executable", "roFile.Text", "/usr/bin/touch", "roArg.Text", sOut)
        db.ReSer(ht, "Tsk(Hourly)", "Objs")
        db.RunSQL("DELETE FROM tblTS", True)
        ' NextRun is set to the current time in the scheduler's own time-and-date format, so
        ' timSch finds the task due in this very minute.
        db.RunSQL("INSERT INTO tblTS VALUES('Hourly','Run Executable/Open File','Run Daily','" & Format(Now, sTFmt & " " & sDFmt) & "','','')", True)
        ' A ScreenSaver task beside it: the screensaver query (user32) is not to be had here.
        db.RunSQL("INSERT INTO tblTS VALUES('Idle','Reminder Notification','Run when idle','SS idle for 5 min.','','')", True)
        Tick("timSch")
        ' The run has finished once the task queue dtTasks is empty and thrTH has been cleared.
        WaitFor(Function() dtTasks.Rows.Count = 0 AndAlso thrTH Is Nothing)
        Assert.True(File.Exists(sOut))
        ' After the run NextRun must equal whatever GetRunTime now gives for the same task.
        Assert.Equal(ts.GetRunTime(ht), TaskRow("Hourly")("NextRun"))
        db.RunSQL("DELETE FROM tblTS", True)
    End Sub

    <Fact>
    Public Sub FinishedTasksSendTheirEmailAndPopUp()
        Using peer As New SmtpPeer
            ' Each message needs a new SmtpPeer, because each peer serves only one connection.
            SaveMailOptions(peer.Port)
            RunOnDemand(NewTask("Tidied", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/bin/true",
                                "chkCplt.Checked", True, "chkCEml.Checked", True, "txtCEml.Text", "me@example.test", "chkCPop.Checked", True))
            WaitFor(Function() peer.Message IsNot Nothing)
            Assert.Contains("Subject: Tidied Task Completed", peer.Message)
            ' The pop-up is found by a LinkLabel that names the task, and it is closed so it does
            ' not stay in OpenForms for later tests.
            Dim popup As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Controls.OfType(Of LinkLabel).Any(Function(l) l.Text.Contains("""Tidied"" has been run.")))
            Assert.NotNull(popup)
            popup.Close()
        End Using
        Using peer As New SmtpPeer
            SaveMailOptions(peer.Port)
            ' A program path that does not exist makes the run fail, which is what the failure
            ' email (chkFail, chkFEml) reports.
            RunOnDemand(NewTask("Broken", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/no/such/tool",
                                "chkFail.Checked", True, "chkFEml.Checked", True, "txtFEml.Text", "me@example.test"))
            WaitFor(Function() peer.Message IsNot Nothing)
            ' Options are cleared before the assertions, so a failing assertion does not leave the
            ' peer's mail settings in place.
            ClearOptions()
            Assert.Contains("Subject: Broken Task Error Report", peer.Message)
            Assert.Contains("X-Priority: 1", peer.Message)
        End Using
    End Sub

    <Fact>
    Public Sub TaskRunningPastItsLimitSendsOneAlert()
        Using peer As New SmtpPeer
            SaveMailOptions(peer.Port)
            Dim ht As Hashtable = NewTask("Slow", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/bin/sleep", "roArg.Text", "3",
                                          "chkOver.Checked", True, "nudOver.Text", "0", "txtOEml.Text", "ops@example.test")
            ' The task runs on its own thread so this test stays free to fire timOver while the
            ' task is still running.
            Dim runner As New Threading.Thread(Sub() RunOnDemand(ht))
            runner.Start()
            WaitFor(Function() dtTasks.Select("TskNm='Slow' AND Status='Running'").Length = 1)
            Tick("timOver")
            WaitFor(Function() peer.Message IsNot Nothing)
            Assert.Contains("Subject: Task Slow is still Running...", peer.Message)
            ' Besides the message itself, the row's OverSent flag must be set once the alert has
            ' gone.
            Assert.True(CBool(dtTasks.Select("TskNm='Slow'")(0)("OverSent")))
            ' Join lets the sleep finish before the options are cleared and the peer is disposed.
            runner.Join()
            ClearOptions()
        End Using
    End Sub
End Class
