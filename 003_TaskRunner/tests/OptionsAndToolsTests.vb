Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Options taking effect, Web Search, the logs' size limit and the shutdown manager.</summary>
Public Class OptionsAndToolsTests

    Public Sub New()
        AppData.Load()
    End Sub

    <Fact>
    Public Sub SavedOptionsTakeEffect()
        ' A new frmMain has to exist, because the effects checked below are read from myMain.
        myMain = New frmMain
        Dim frm As New frmOpt
        frm.Show()
        ' "5" minutes gives 5 × 60 × 1000 = 300000 ms for timEml, and the log limit of 100 is
        ' expected to show up in iLog.
        frm.txtTim.Text = "5" : frm.cboDflt.Text = "Email Monitor" : frm.nudLog.Value = 100
        frm.btnOK.PerformClick()
        Assert.Equal(300000, myMain.timEml.Interval)
        Assert.True(myMain.mnuEM.DefaultItem)
        Assert.False(myMain.mnuTS.DefaultItem)
        Assert.Equal(100, iLog)

        ' A tray double-click opens the default window.
        GetType(frmMain).GetMethod("DfltApp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(myMain, {Nothing, EventArgs.Empty})
        Assert.NotNull(myEml)
        myEml.Close()
        ' The shared myMain, the saved options and iLog are put back (512 is the value the other
        ' tests restore too), so later tests start from the usual state.
        myMain = Nothing
        ClearOptions()
        iLog = 512
    End Sub

    <Fact>
    Public Sub SearchOpensTheEnginesAddressAndKeepsTheHistory()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sOpened As String = Path.Combine(sDir, "opened.txt")
        ' A fake xdg-open placed first on PATH appends each address it gets to opened.txt, one
        ' line for each search.
        File.WriteAllText(Path.Combine(sDir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & sOpened & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(sDir, "xdg-open")).WaitForExit()
        ' PATH is changed for this whole test process and every child it starts, and it stays
        ' changed for the tests that follow.
        Environment.SetEnvironmentVariable("PATH", sDir & ":" & Environment.GetEnvironmentVariable("PATH"))

        For Each engine As String In {"rdoSchG", "rdoSchY"}
            mySrch = New frmSrch
            mySrch.Show()
            ' The engine's name goes into the query, so the two addresses can be told apart.
            mySrch.cboSrch.Text = "tea cups " & engine
            If engine = "rdoSchG" Then mySrch.rdoSchG.Checked = True Else mySrch.rdoSchY.Checked = True
            mySrch.btnSrch.PerformClick()
        Next
        ' The opened file may be written some time after the click, so the test waits for both
        ' lines.
        WaitFor(Function() File.Exists(sOpened) AndAlso File.ReadAllLines(sOpened).Length = 2)
        ' Spaces become "+", e.g. "tea cups rdoSchG" gives q=tea+cups+rdoSchG; Google takes the
        ' query as q and Yahoo as p.
        Assert.Equal({"http://www.google.com/search?q=tea+cups+rdoSchG", "http://search.yahoo.com/search?p=tea+cups+rdoSchY"}, File.ReadAllLines(sOpened))
        Dim db As New clsDB
        Dim saved As Hashtable = db.DeSer("SrchConfig", "Objs")
        ' The history is expected newest first: the Yahoo search done last comes before the Google
        ' one.
        Assert.Equal(New ArrayList From {"tea cups rdoSchY", "tea cups rdoSchG"}, saved("cboSrch.Items"))
    End Sub

    <Fact>
    Public Sub LogsAreCutToTheSizeLimit()
        Dim logs As New clsMisc
        ' With iLog at 1 the log is expected to stay within 1024 characters, while 30 lines of
        ' about 90 characters each would come to about 2700.
        iLog = 1
        For i As Integer = 1 To 30
            logs.LogHndlr("Cut.log", "line " & i & " " & New String("x"c, 80))
        Next
        ' iLog is restored before the assertions, so a failure does not leave the limit at 1 for
        ' other tests.
        iLog = 512
        Dim text As String = LogText("Cut.log")
        Assert.True(text.Length <= 1024)
        Assert.Contains("line 30 ", text)
        Assert.DoesNotContain("line 1 ", text)
    End Sub

    <Fact>
    Public Sub ShutdownManagerRunsShutdownTasksBeforeItsCountdown()
        Dim db As New clsDB
        ' With tblTS empty, AtExit is the only Shutdown task the manager can find.
        db.RunSQL("DELETE FROM tblTS", True)
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim ht As Hashtable = NewTask("AtExit", "Run Executable/Open File", "chkSD.Checked", True, "roMeth.Text", "Run Executable",
                                      "roFile.Text", "/bin/sh", "roArg.Text", "-c ""sleep 1; touch " & sOut & """")
        db.ReSer(ht, "Tsk(AtExit)", "Objs")
        db.RunSQL("INSERT INTO tblTS VALUES('AtExit','Run Executable/Open File','Shutdown, Run On Demand','On Demand','','')", True)

        ' Tag 0 is the log off choice: the manager always counts down, and the test cancels it there.
        mySD = New frmSD With {.Tag = 0}
        mySD.Show()
        ' The label is held in a local so the lambda below can read it.
        Dim lblSts As Label = mySD.lblSts
        WaitFor(Function() lblSts.Text.StartsWith("TaskRunner will exit in"))
        ' The countdown lasts 5 s and then ends the program: cancel it at once, as Cancel Shutdown does.
        Dim thrSD = CType(GetType(frmSD).GetField("thrSD", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mySD), BGWThread)
        thrSD.CancelAsync()
        ' The queued task had finished before the countdown began.
        Assert.True(File.Exists(sOut))
        WaitFor(Function() dtTasks.Rows.Count = 0 AndAlso thrTH Is Nothing)
        Assert.Contains("The Task: ""AtExit"" was started by TaskRunner.", LogText("TskSch.log"))
        mySD.Close()
        db.RunSQL("DELETE FROM tblTS", True)
    End Sub
    <Fact>
    Public Sub LogWindowShowsTheLogClosesWithEscapeAndKeepsItsPlace()
        Dim logs As New clsMisc
        ' Writes a known line, so the log exists and has text for the window to show.
        logs.LogHndlr("TskSch.log", "shown in the window")
        ' The first pass moves the window to Left = 123 and closes it; the second opens a new
        ' window and expects it back at 123.
        For Each iLeft As Integer In {0, 1}
            MenuTSLog()
            ' Single also checks that the window from the first pass was disposed and did not stay
            ' open.
            Dim frm As frmLog = Application.OpenForms.OfType(Of frmLog).Single()
            Assert.Equal(LogText("TskSch.log"), frm.txtLog.Text)
            If iLeft = 1 Then
                Assert.Equal(123, frm.Left)
            Else
                frm.Left = 123
            End If
            ' Calls the text box's protected OnKeyPress with the Escape character, as if the key
            ' had been typed into the log text.
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.txtLog, {New KeyPressEventArgs(ChrW(Keys.Escape))})
            Assert.True(frm.IsDisposed)
        Next
    End Sub

    <Fact>
    Public Sub DatabaseBackupIsWritten()
        myMain = New frmMain
        ' Deleting the old backup first means the length check can only pass on a file written by
        ' this tick.
        File.Delete(sDPath & "/TRBak.db")
        ' The backup timer's handler is called directly, with no wait for its interval.
        GetType(frmMain).GetMethod("timBak_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(myMain, {Nothing, EventArgs.Empty})
        Assert.True(New FileInfo(sDPath & "/TRBak.db").Length > 0)
        myMain = Nothing
    End Sub
End Class
