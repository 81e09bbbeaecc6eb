''' <summary>Monitor Processes/Services and System Cleanup, as far as this machine has their hosts.</summary>
Public Class SystemTests

    Public Sub New()
        AppData.Load()
    End Sub

    <Fact>
    Public Sub CleanupMovesOnlyOldDesktopFilesAndCollectsTheFailures()
        ' A fresh folder under the temp path on each run keeps the desktop and target folders free
        ' of files from earlier runs.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "clean" & Guid.NewGuid().ToString("N"))
        Dim sDesk As String = Path.Combine(sDir, "Desktop"), sKeep As String = Path.Combine(sDir, "Old")
        Directory.CreateDirectory(sDesk) : Directory.CreateDirectory(sKeep)
        ' The desktop folder named the XDG way, in the test's own config folder.
        File.WriteAllText(Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "user-dirs.dirs"), "XDG_DESKTOP_DIR=""" & sDesk & """" & vbLf)
        ' Confirms the runtime resolves the desktop from that file, so the cleanup acts on this
        ' folder and not on a real desktop.
        Assert.Equal(sDesk, Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        File.WriteAllText(Path.Combine(sDesk, "old.txt"), "old")
        ' A last access 40 days back is past the 30-day limit set by scTDF below, while new.txt,
        ' just written, is within it and must stay.
        File.SetLastAccessTime(Path.Combine(sDesk, "old.txt"), Now.AddDays(-40))
        File.WriteAllText(Path.Combine(sDesk, "new.txt"), "new")

        ' The options ask for desktop files older than 30 days to be moved to sKeep rather than
        ' deleted.
        RunOnDemand(NewTask("Tidy", "Perform System Cleanup", "scIE.Checked", True, "scHist.Checked", True,
                            "scDS.Checked", False, "scTDS.Text", "", "scDF.Checked", True, "scTDF.Text", "30", "scMove.Text", "Move files to:", "scFldr.Text", sKeep))

        Assert.True(File.Exists(Path.Combine(sKeep, "old.txt")))
        Assert.False(File.Exists(Path.Combine(sDesk, "old.txt")))
        Assert.True(File.Exists(Path.Combine(sDesk, "new.txt")))
        ' The move succeeds, yet the task ends as errored: failures from the other checked steps
        ' are collected into the status and the scheduler log instead of stopping the move.
        Assert.Equal("Error Occured!", TaskRow("Tidy")("Status"))
        Assert.Contains("The Task: ""Tidy"" (Action: ""Perform System Cleanup"") encountered errors.", LogText("TskSch.log"))
        Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub MonitorMailsThatTheMachineCouldNotBeReached()
        ' The saved Options point mail at the peer's port, and the test then waits until the peer
        ' has recorded a message.
        Using peer As New SmtpPeer
            SaveMailOptions(peer.Port)
            ' With pmName empty, there is no machine name, so the subject reads "remote machine:
            ' :" with nothing between the colons.
            RunOnDemand(NewTask("Watch", "Monitor Processes/Services", "pmLocal.Checked", True, "pmType.Text", "Process", "pmName.Text", "",
                                "pmEmail.Text", "ops@example.test", "pmList.Items", New ArrayList))
            WaitFor(Function() peer.Message IsNot Nothing)
            ' Options are cleared before the asserts, so a failing assert does not leave these
            ' mail settings behind for other tests.
            ClearOptions()
            Assert.Contains("Subject: TR Monitor - The remote machine: : could not be reached.", peer.Message)
            Assert.Contains("To: ops@example.test", peer.Message)
        End Using
    End Sub
End Class
