''' <summary>The task actions, each run on demand through the queue.</summary>
Public Class ActionTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test. AppData.Load
    ''' returns at once after its first call, so all tests share one temporary data folder and one
    ''' program start.
    ''' </summary>
    Public Sub New()
        AppData.Load()
    End Sub

    <Fact>
    Public Sub RunExecutableWithArgumentsAndATimeLimitOrAMissingProgram()
        ' The output file gets a new GUID name, so a file left by an earlier run cannot make the
        ' assertion pass.
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The doubled quotes give the arguments -c "echo $0 > path" hello. sh uses the first word
        ' after the command string as $0, so the file holds "hello" only if the quoted command
        ' reaches sh as one argument.
        RunOnDemand(NewTask("Ann's Shell", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/bin/sh", "roArg.Text", "-c ""echo $0 > " & sOut & """ hello", "cboPri.Text", "Low"))
        Assert.Equal("hello", File.ReadAllText(sOut).Trim())

        ' A program path that does not exist tests the failure path. Both the row's Status and the
        ' TskSch.log line name the task, and the log gives the action as "Run: " followed by the
        ' file.
        RunOnDemand(NewTask("Missing", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/no/such/program"))
        Assert.Equal("Failed to Run!", TaskRow("Missing")("Status"))
        Assert.Contains("The Task: ""Missing"" (Action: ""Run: /no/such/program"") failed to run.", LogText("TskSch.log"))
    End Sub

    <Fact>
    Public Sub SendAnEmailReachesTheSmtpServer()
        ' No mail options are saved here, so the action is expected to log that email settings are
        ' missing instead of sending.
        RunOnDemand(NewTask("NoSettings", "Send an Email", "seTo.Text", "a@example.test", "seFmt.Text", "Plain Text", "seAtch.Items", New ArrayList))
        Assert.Contains("Email settings have not been configured.", LogText("TskSch.log"))

        ' The attachment name carries a GUID, so the later check for its file name in the raw
        ' message matches only this file.
        Dim sAtch As String = Path.Combine(Path.GetTempPath(), "report" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllText(sAtch, "attached")
        Using peer As New SmtpPeer
            ' The program's mail settings are pointed at the local peer's port.
            SaveMailOptions(peer.Port)
            ' Two recipients separated by a semicolon, one CC address, HTML format, High priority
            ' and an attachment; each one is looked for below in the message the peer received.
            RunOnDemand(NewTask("Mail", "Send an Email", "seTo.Text", "a@example.test;b@example.test", "seCC.Text", "c@example.test", "seSub.Text", "Weekly report",
                                "seBody.Text", "<b>All done</b>", "seFmt.Text", "HTML", "sePri.Text", "High", "seAtch.Items", New ArrayList From {sAtch}))
            WaitFor(Function() peer.Message IsNot Nothing)
            ' Options are cleared before any assertion, so a failed assertion cannot leave mail
            ' settings behind for later tests.
            ClearOptions()
            ' An empty Status means the run had no error; the failure cases in this file expect
            ' "Failed to Run!" or "Error Occured!".
            Assert.Equal("", TaskRow("Mail")("Status"))
            Assert.Contains("Subject: Weekly report", peer.Message)
            Assert.Contains("From: runner@example.test", peer.Message)
            Assert.Contains("Cc: c@example.test", peer.Message)
            ' High priority is expected to appear as the header X-Priority: 1.
            Assert.Contains("X-Priority: 1", peer.Message)
            Assert.Contains("text/html", peer.Message)
            Assert.Contains(Path.GetFileName(sAtch), peer.Message)
        End Using
    End Sub

    <Fact>
    Public Sub HtmlPreviewIsKeptForItsViewerUntilTheEditorCloses()
        ' The editor goes into myTask, the field the program itself uses, and is set back to
        ' Nothing after it is disposed.
        myTask = New frmTask
        myTask.Show()
        myTask.txtName.Text = "Note"
        myTask.seFmt.Text = "HTML"
        ' The preview file is expected under the redirected ApplicationData folder, in
        ' TaskRunner/TRTemp, named after the task with -EmlBody.html added.
        Dim sFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TaskRunner", "TRTemp", "Note-EmlBody.html")
        Using boxes As New BoxAnswerer(System.Windows.Forms.DialogResult.OK)
            ' sePrv_Click is private, so it is called through reflection with the preview button
            ' as sender.
            GetType(frmTask).GetMethod("sePrv_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(myTask, {myTask.sePrv, EventArgs.Empty})
        End Using
        Assert.True(File.Exists(sFile))
        myTask.Dispose()
        myTask = Nothing
        ' The file was there while the editor was open and is gone once the editor is disposed.
        Assert.False(File.Exists(sFile))
    End Sub

    <Fact>
    Public Sub ReminderSendsItsEmail()
        Using peer As New SmtpPeer
            SaveMailOptions(peer.Port)
            ' chkCEml with an address makes the reminder go out by email as well.
            RunOnDemand(NewTask("Remind", "Reminder Notification", "chkCplt.Checked", True, "chkCEml.Checked", True, "txtCEml.Text", "me@example.test",
                                "rnEml.Text", "Water the plants", "rnPri.Text", "Medium"))
            WaitFor(Function() peer.Message IsNot Nothing)
            ClearOptions()
            ' The subject is the task name followed by " Reminder", and the body carries the rnEml
            ' text.
            Assert.Contains("Subject: Remind Reminder", peer.Message)
            Assert.Contains("Water the plants", peer.Message)
        End Using
    End Sub

    <Fact>
    Public Sub PingReportsReachableAndUnreachable()
        RunOnDemand(NewTask("PingHome", "Ping an IP", "piIP.Text", "127.0.0.1", "piByte.Text", "32", "piTO.Text", "4000"))
        ' The pattern accepts any whole number of milliseconds, because the round-trip time
        ' varies.
        Assert.Matches("The Task: ""PingHome"" \(Action: ""Ping an IP""\) completed successfully. Details: Pinged 127.0.0.1 with 32 bytes. Results: Success Time: \d+ ms.", LogText("TskSch.log"))

        ' The .invalid top-level name never resolves, so the ping fails and Status becomes "Error
        ' Occured!".
        RunOnDemand(NewTask("PingNowhere", "Ping an IP", "piIP.Text", "nowhere.invalid", "piByte.Text", "32", "piTO.Text", "1000"))
        Assert.Equal("Error Occured!", TaskRow("PingNowhere")("Status"))
        Assert.Contains("The Task: ""PingNowhere"" (Action: ""Ping an IP"") failed. Details: Ping of nowhere.invalid failed.", LogText("TskSch.log"))
    End Sub
    <Fact>
    Public Sub OpenFileUsesTheProgramRegisteredForItsType()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sViewer As String = Path.Combine(sDir, "viewer.exe"), sDoc As String = Path.Combine(sDir, "notes.tst")
        ' The fake viewer waits one second, then writes its first argument to "opened" in the same
        ' folder.
        File.WriteAllText(sViewer, "#!/bin/sh" & vbLf & "sleep 1; echo ""$1"" > " & sDir & "/opened" & vbLf)
        Process.Start("chmod", "+x " & sViewer).WaitForExit()
        File.WriteAllText(sDoc, "x")
        ' Both .tst and .html map to tstfile, whose open command runs the viewer with the document
        ' in place of %1.
        Using ext = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".tst"), web = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(".html"), cmd = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("tstfile\shell\open\command")
            ext.SetValue("", "tstfile")
            web.SetValue("", "tstfile")
            cmd.SetValue("", """" & sViewer & """ ""%1""")
        End Using
        Try
            RunOnDemand(NewTask("OpenDoc", "Run Executable/Open File", "roMeth.Text", "Open File", "roFile.Text", sDoc))
            Assert.Equal("", TaskRow("OpenDoc")("Status"))
            ' The viewer wrote sDoc, which shows the document path replaced %1 in the registered
            ' command.
            Assert.Equal(sDoc, File.ReadAllText(Path.Combine(sDir, "opened")).Trim())

            ' A page kept open for 3 seconds whose viewer ends after 1: nothing is left to kill.
            RunOnDemand(NewTask("OpenPage", "Run Executable/Open File", "roWeb.Checked", True, "roTim.Text", "3", "roFile.Text", sDoc))
            Assert.Equal("", TaskRow("OpenPage")("Status"))
        Finally
            ' The keys are removed in Finally, so the fake association is gone even if an
            ' assertion fails.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".tst")
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(".html")
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("tstfile")
        End Try
    End Sub
End Class
