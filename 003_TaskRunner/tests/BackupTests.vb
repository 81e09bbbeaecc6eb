Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>The Backup/Download/Delete action: local copies, zips, archives, filters and FTP.</summary>
Public Class BackupTests : Implements IDisposable
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own GUID folder holding
    ''' src, dest and, for FTP tests, the server root. Dispose deletes the whole folder.
    ''' </summary>
    Private ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "bdd" & Guid.NewGuid().ToString("N"))
    Private ReadOnly sSrc As String = Path.Combine(sDir, "src")
    Private ReadOnly sDest As String = Path.Combine(sDir, "dest")
    Private ftpServer As Process

    ''' <summary>
    ''' The two source files have different extensions, so the filter tests can keep one file and
    ''' drop the other.
    ''' </summary>
    Public Sub New()
        AppData.Load()
        Directory.CreateDirectory(sSrc)
        Directory.CreateDirectory(sDest)
        File.WriteAllText(Path.Combine(sSrc, "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(sSrc, "b.log"), "beta")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The FTP process serves from inside sDir, so it is killed and waited on before the folder
        ' is deleted. It exists only after StartFtp has run.
        If ftpServer IsNot Nothing Then ftpServer.Kill() : ftpServer.WaitForExit()
        Directory.Delete(sDir, True)
    End Sub

    ''' <summary>
    ''' The task's source is the whole src folder and its destination is dest; any extra key/value
    ''' pairs in kv are added after these defaults.
    ''' </summary>
    Private Function Backup(ByVal sName As String, ByVal sType As String, ByVal ParamArray kv() As Object) As Hashtable
        Return NewTask(sName, "Backup/Download/Delete", New Object() {"bdType.Text", sType, "bdDest.Text", sDest,
                       "bdSrc.Items", New ArrayList From {New ListViewItem({sSrc, "Folder"})}}.Concat(kv).ToArray())
    End Function

    ''' <summary>An FTP server on 127.0.0.1:21 (the port the program connects to), user u, password p.</summary>
    Private Function StartFtp() As String
        Dim sRoot As String = Path.Combine(sDir, "ftp")
        Directory.CreateDirectory(sRoot)
        ftpServer = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p 21 -w -d " & sRoot & " -u u -P p") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' The check repeats until a TCP connection to port 21 succeeds. A refused connection
        ' throws and returns False, so the tests do not start before the server listens.
        WaitFor(Function()
                    Try
                        Using c As New Net.Sockets.TcpClient("127.0.0.1", 21)
                            Return True
                        End Using
                    Catch ex As Exception
                        Return False
                    End Try
                End Function)
        Return sRoot
    End Function

    Private Shared Function ZipNames(ByVal sZip As String) As String()
        Using z As New ZipFile(sZip)
            ' Entries are reduced to file names and sorted, so the comparison ignores folder paths
            ' inside the zip and entry order.
            Return z.Cast(Of ZipEntry).Select(Function(e) Path.GetFileName(e.Name)).OrderBy(Function(n) n).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub LocalBackupCopiesOrZipsAndKeepsArchives()
        RunOnDemand(Backup("Plain", "Local Backup"))
        ' The plain copy repeats the absolute source path below "Plain(Backup)". For example, with
        ' sSrc /tmp/bddX/src the file is dest/Plain(Backup)/tmp/bddX/src/a.txt.
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(sDest, "Plain(Backup)") & sSrc & "/a.txt"))

        ' This task zips at level 9, keeps archives, and sets bdTArc to 1.
        Dim zipped As Hashtable = Backup("Docs", "Local Backup", "bdZip.Checked", True, "bdZLvl.Text", "9", "bdArc.Checked", True, "bdTArc.Text", "1")
        RunOnDemand(zipped)
        Dim sZip As String = Path.Combine(sDest, "Docs(Backup)", "Docs(Backup).zip")
        Assert.Equal({"a.txt", "b.log"}, ZipNames(sZip))
        File.WriteAllText(Path.Combine(sSrc, "c.txt"), "gamma")
        RunOnDemand(zipped)
        ' After c.txt is added, the second run writes a zip with three entries. The previous zip,
        ' still holding only two, is now found under Docs(Archive1).
        Assert.Equal({"a.txt", "b.log", "c.txt"}, ZipNames(sZip))
        Assert.Equal({"a.txt", "b.log"}, ZipNames(Path.Combine(sDest, "Docs(Archive1)", "Docs(Backup).zip")))
        Assert.Equal("", TaskRow("Docs")("Status"))
    End Sub

    <Fact>
    Public Sub FilterMadeInTheFilterFormExcludesByExtension()
        ' The filter form is opened from the task editor and hands its lines back to it.
        myTask = New frmTask
        myTask.bdType.Text = "Local Backup"
        Dim frm As New frmFltr
        frm.Show()
        ' A single rule: exclude when the file extension equals ".log".
        frm.cboFltr.Text = "Exclude" : frm.cboType.Text = "File Extension" : frm.cboOpr.Text = "Equals" : frm.txtCrit.Text = ".log"
        frm.btnAdd.PerformClick()
        frm.btnOK.PerformClick()
        ' The filter lines are copied out before the editor is disposed, because they live in its
        ' bdFltrs list.
        Dim filters As New ArrayList(myTask.bdFltrs.Items)
        myTask.Dispose()
        myTask = Nothing
        Assert.Equal(1, filters.Count)

        ' With bdFltr on and that one line, a.txt is copied and b.log is left out.
        RunOnDemand(Backup("Filtered", "Local Backup", "bdFltr.Checked", True, "bdFltrs.Items", filters))
        Dim sCopy As String = Path.Combine(sDest, "Filtered(Backup)") & sSrc
        Assert.True(File.Exists(sCopy & "/a.txt"))
        Assert.False(File.Exists(sCopy & "/b.log"))
    End Sub

    <Fact>
    Public Sub FoldersAddedTogetherReplaceTheFilesTheyCoverWhenALaterOneIsRefused()
        myTask = New frmTask
        myTask.Show()
        myTask.bdType.Text = "Local Backup"
        ' The list starts with a.txt as a single File and dest as a Full entry.
        myTask.bdSrc.Items.Add(New ListViewItem({sSrc & "/a.txt", "File"}))
        myTask.bdSrc.Items.Add(New ListViewItem({sDest, "Full"}))
        ' The folder of a.txt, then one that is already in the list.
        Using boxes As New BoxAnswerer(DialogResult.OK, Sub(f)
                                                            Dim brws As frmBrws = f
                                                            ' The browser hands back src, the folder that holds
                                                            ' a.txt, and dest, which is already in the list.
                                                            brws.SelectedPath = {sSrc, sDest}
                                                            brws.DialogResult = DialogResult.OK
                                                        End Sub)
            myTask.mnuFldr.PerformClick()
        End Using
        Dim items As String() = myTask.bdSrc.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
        myTask.Dispose()
        myTask = Nothing
        ' The src Folder entry has replaced the a.txt File entry it covers, and dest stays once
        ' with its Full kind.
        Assert.Equal({sDest & " Full", sSrc & " Folder"}, items)
    End Sub

    <Fact>
    Public Sub FtpBackupAndDownloadOrAWrongPassword()
        Dim sRoot As String = StartFtp()
        Dim cryp As New clsCryp
        ' Shared login fields. Each task adds its password passed through clsCryp.Encrypt, in the
        ' form a saved task holds it.
        Dim login() As Object = {"bdAddr.Text", "ftp://127.0.0.1", "bdUser.Text", "u", "bdPasv.Checked", True}

        ' The relative destination "bk" is created on the server. The upload lands under
        ' bk/Site(Backup) followed by the full source path.
        RunOnDemand(Backup("Site", "FTP Backup", login.Concat({"bdPass.Text", cryp.Encrypt("p"), "bdDest.Text", "bk"}).ToArray()))
        Assert.Equal("", TaskRow("Site")("Status"))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(sRoot, "bk", "Site(Backup)") & sSrc & "/a.txt"))

        Directory.CreateDirectory(Path.Combine(sRoot, "pub"))
        File.WriteAllText(Path.Combine(sRoot, "pub", "news.txt"), "fresh")
        ' The server folder pub is downloaded into dest/Fetch(Download)/pub.
        RunOnDemand(NewTask("Fetch", "Backup/Download/Delete", login.Concat({"bdPass.Text", cryp.Encrypt("p"), "bdType.Text", "FTP Download", "bdDest.Text", sDest,
                            "bdSrc.Items", New ArrayList From {New ListViewItem({"pub", "Folder"})}}).ToArray()))
        Assert.Equal("fresh", File.ReadAllText(Path.Combine(sDest, "Fetch(Download)", "pub", "news.txt")))

        File.WriteAllText(Path.Combine(sRoot, "pub", "old.log"), "stale")
        File.WriteAllText(Path.Combine(sRoot, "pub", "keep.txt"), "kept")
        ' FTP Delete with an include filter for ".log" and bdClr on; only old.log should go from
        ' pub.
        RunOnDemand(NewTask("Prune", "Backup/Download/Delete", login.Concat({"bdPass.Text", cryp.Encrypt("p"), "bdType.Text", "FTP Delete", "bdFltr.Checked", True,
                            "bdFltrs.Items", New ArrayList From {"Include:  file extension equals "".log"""}, "bdClr.Checked", True,
                            "bdSrc.Items", New ArrayList From {New ListViewItem({"pub", "Folder"})}}).ToArray()))
        ' Two names left are taken for an empty folder; the server refuses to remove it, as it still holds them.
        Assert.Equal({"keep.txt", "news.txt"}, Directory.GetFiles(Path.Combine(sRoot, "pub")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Contains("Could not delete folder: pub. Details: ", LogText("TskSch.log"))

        ' A wrong password is refused by the server with code 530, and the row's Status becomes
        ' "Error Occured!".
        RunOnDemand(Backup("Denied", "FTP Backup", login.Concat({"bdPass.Text", cryp.Encrypt("wrong")}).ToArray()))
        Assert.Equal("Error Occured!", TaskRow("Denied")("Status"))
        Assert.Contains("The Task: ""Denied"" (Action: ""Backup/Download/Delete"") encountered errors. Details: Code: 530 Message: Authentication failed.", LogText("TskSch.log"))

        ' With no user or password given, the log reports incomplete credentials.
        RunOnDemand(Backup("NoLogin", "FTP Backup", "bdAddr.Text", "ftp://127.0.0.1"))
        Assert.Contains("""NoLogin"" (Action: ""Backup/Download/Delete"") encountered errors. Details: FTP Login Failed. Incomplete credentials.", LogText("TskSch.log"))
    End Sub
    <Fact>
    Public Sub WebDownloadAndLocalDelete()
        Dim http As New Net.HttpListener
        ' Binding to port 0 makes the system choose a free port. The listener is stopped so that
        ' HttpListener can take that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim iPort As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        http.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        http.Start()
        ' The background thread answers a single request with the body "served", whatever path is
        ' asked for.
        Dim server As New Threading.Thread(Sub()
                                               Dim ctx As Net.HttpListenerContext = http.GetContext()
                                               Dim body As Byte() = Text.Encoding.UTF8.GetBytes("served")
                                               ctx.Response.OutputStream.Write(body, 0, body.Length)
                                               ctx.Response.Close()
                                           End Sub) With {.IsBackground = True}
        server.Start()
        ' The last part of the URL, page.txt, becomes the file name under Web(Download).
        RunOnDemand(NewTask("Web", "Backup/Download/Delete", "bdType.Text", "Web Download", "bdDest.Text", sDest,
                            "bdSrc.Items", New ArrayList From {New ListViewItem({"http://127.0.0.1:" & iPort & "/page.txt", "File"})}))
        http.Stop()
        Assert.Equal("served", File.ReadAllText(Path.Combine(sDest, "Web(Download)", "page.txt")))

        ' A Local Delete of the src folder removes both files and leaves Status empty.
        RunOnDemand(Backup("Purge", "Local Delete"))
        Assert.Empty(Directory.GetFiles(sSrc))
        Assert.Equal("", TaskRow("Purge")("Status"))
    End Sub
    <Fact>
    Public Sub BrowserListsTheFtpServersFoldersAndFiles()
        Dim sRoot As String = StartFtp()
        Directory.CreateDirectory(Path.Combine(sRoot, "pub"))
        File.WriteAllText(Path.Combine(sRoot, "top.txt"), "t")
        ' A folder the server refuses to enter: it points outside the served root.
        Process.Start("ln", "-s " & sDir & " " & Path.Combine(sRoot, "out")).WaitForExit()
        myTask = New frmTask
        ' The browser reads its login from the editor's fields. Here the password is typed plain,
        ' as a user would enter it.
        myTask.bdAddr.Text = "ftp://127.0.0.1" : myTask.bdUser.Text = "u" : myTask.bdPass.Text = "p" : myTask.bdPasv.Checked = True
        Dim brws As New frmBrws With {.BrowseType = "FTP File"}
        brws.Show()
        Assert.Equal({"out", "pub", "top.txt"}, brws.lvwBrws.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())

        ' "out" is focused, then the private double-click handler is called through reflection.
        ' BoxAnswerer answers the message box the refusal brings up, and WaitFor waits until
        ' exactly one box has been seen.
        brws.lvwBrws.FocusedItem = brws.lvwBrws.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "out")
        Using boxes As New BoxAnswerer(DialogResult.OK)
            GetType(frmBrws).GetMethod("lvwBrws_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(brws, {brws.lvwBrws, EventArgs.Empty})
            WaitFor(Function() boxes.Seen.Count = 1)
        End Using
        ' After the refusal the browser stays at the root and still lists the same three entries.
        Assert.Equal("Current Folder: /", brws.lblAddr.Text)
        Assert.Equal(3, brws.lvwBrws.Items.Count)
        brws.Close()
        myTask.Dispose()
        myTask = Nothing
    End Sub
End Class
