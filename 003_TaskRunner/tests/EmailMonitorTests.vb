Imports System.Net
Imports System.Windows.Forms
Imports System.Security.Cryptography.X509Certificates

''' <summary>The Email Monitor: accounts added through the account form, checks against scripted servers.</summary>
Public Class EmailMonitorTests

    ''' <summary>
    ''' tblEM and tblEmls are emptied before every test, so account rows and stored message ids from
    ''' earlier tests do not count as seen.
    ''' </summary>
    Public Sub New()
        AppData.Load()
        Dim db As New clsDB
        db.RunSQL("DELETE FROM tblEM", True)
        db.RunSQL("DELETE FROM tblEmls", True)
    End Sub

    ''' <summary>Fills and saves the account form; the form checks names against the monitor's list.</summary>
    Private Shared Sub AddAccount(ByVal sName As String, ByVal sType As String, ByVal iPort As Integer, Optional ByVal bSSL As Boolean = False, Optional ByVal sPass As String = "secret")
        ' A monitor window is created and filled first, because the account form checks names
        ' against it.
        myEml = New frmEml
        myEml.ItemRefresh(Nothing)
        Dim frm As New frmAcct
        frm.Show()
        frm.txtName.Text = sName : frm.cboType.Text = sType : frm.chkSSL.Checked = bSSL
        frm.txtSvr.Text = "127.0.0.1" : frm.txtPort.Text = CStr(iPort)
        frm.txtUser.Text = "me" : frm.txtPass.Text = sPass : frm.chkWav.Checked = False
        frm.btnOK.PerformClick()
        ' The monitor is disposed and cleared after saving, so each call starts with a new one.
        myEml.Dispose()
        myEml = Nothing
    End Sub

    Private Shared Function Line(ByVal sName As String) As DataRow
        Dim db As New clsDB
        ' Rows(0) assumes the account row exists.
        Return CType(db.RunSQL("SELECT * FROM tblEM WHERE ItmNm='" & sName & "'", False), DataTable).Rows(0)
    End Function

    <Fact>
    Public Sub PopCheckCountsOnlyIdsNotSeenBefore()
        ' The assertions expect the first id list at the first check and the second list at the
        ' next: a1 and b2 are new at first, then only c3.
        Using peer As New MailPeer(False, Nothing, {"a1", "b2"}, {"a1", "b2", "c3"})
            AddAccount("Home", "POP", peer.Port)
            Dim em As New clsEM
            em.CheckEmail()
            Assert.Equal("Home - 2 new message(s)", Line("Home")("Display"))
            em.CheckEmail()
            Assert.Equal("Home - 1 new message(s)", Line("Home")("Display"))
            ' After a successful check ActImg is "0", which a new monitor window shows as image
            ' index 0.
            Assert.Equal("0", Line("Home")("ActImg"))
        End Using
        Dim frm As New frmEml
        frm.ItemRefresh(Nothing)
        Assert.Equal("Home - 1 new message(s)", frm.lvwEml.Items(0).Text)
        Assert.Equal(0, frm.lvwEml.Items(0).ImageIndex)
    End Sub

    <Fact>
    Public Sub PopOverSslAndImapAreChecked()
        Dim cert As X509Certificate2 = MailPeer.MakeCertificate()
        ' Only the test certificate is accepted, matched by its hash. The callback is reset in
        ' Finally, so later tests use the default validation.
        ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) c.GetCertHashString() = cert.GetCertHashString()
        ' A long mailbox: the UIDL answer is longer than one TLS record, so it arrives in several reads.
        Dim ids As String() = Enumerable.Range(1, 1500).Select(Function(i) "big-" & i.ToString("00000") & "-").ToArray()
        Try
            ' POP over SSL offers 1500 ids, then the same list without the first. IMAP offers 5, 6
            ' and 9 both times.
            Using pop As New MailPeer(False, cert, ids, ids.Skip(1).ToArray()), imap As New MailPeer(True, Nothing, {"5", "6", "9"}, {"5", "6", "9"})
                AddAccount("Secure", "POP", pop.Port, True)
                AddAccount("Imap", "IMAP", imap.Port)
                Dim em As New clsEM
                em.CheckEmail()
                Assert.Equal("Secure - 1500 new message(s)", Line("Secure")("Display"))
                Assert.Equal("Imap - 3 new message(s)", Line("Imap")("Display"))
                ' Every id was stored whole: one message gone on the server leaves nothing new.
                em.CheckEmail()
                ' Every id from the second check was already stored by the first, so neither
                ' account reports anything new.
                Assert.Equal("Secure - 0 new message(s)", Line("Secure")("Display"))
                Assert.Equal("Imap - 0 new message(s)", Line("Imap")("Display"))
            End Using
        Finally
            ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub RefusedLoginShowsAndTheNextAccountIsStillChecked()
        ' Each peer offers one id. Only the first account gets a wrong password.
        Using bad As New MailPeer(False, Nothing, {"q"}), good As New MailPeer(False, Nothing, {"r"})
            AddAccount("Bad", "POP", bad.Port, sPass:="wrong")
            AddAccount("Good", "POP", good.Port)
            Dim em As New clsEM
            em.CheckEmail()
            ' The failed login shows in the account's Display and in EmlErr.log, and the next
            ' account is still checked and reports its one message.
            Assert.StartsWith("Bad - Error: Login failed", CStr(Line("Bad")("Display")))
            Assert.Contains("Account ""Bad"": Login failed", LogText("EmlErr.log"))
            Assert.Equal("Good - 1 new message(s)", Line("Good")("Display"))
        End Using
    End Sub
    <Fact>
    Public Sub AccountsAreAddedEditedAndDeletedInTheMonitorWindow()
        Dim db As New clsDB
        ' EmlInfo is removed, so the info notice shows when the first account is added.
        db.RunSQL("DELETE FROM tblVars WHERE VarNm='EmlInfo'", True)
        Dim sServer As String = "mail.example.test", iNotices As Integer
        myEml = New frmEml
        myEml.Show()
        ' The callback handles each form that opens. For frmInfo it counts the notice, ticks
        ' chkOpt and presses OK. For frmAcct it fills in a new account only when CurAcct is
        ' Nothing, and always sets the server and port.
        Using boxes As New BoxAnswerer(Windows.Forms.DialogResult.Yes,
                                       Sub(f)
                                           If TypeOf f Is frmInfo Then
                                               iNotices += 1
                                               CType(f, frmInfo).chkOpt.Checked = True
                                               CType(f, frmInfo).btnOK.PerformClick()
                                           ElseIf TypeOf f Is frmAcct Then
                                               Dim acct As frmAcct = f
                                               If acct.CurAcct Is Nothing Then
                                                   acct.txtName.Text = "Work" : acct.cboType.Text = "POP" : acct.txtUser.Text = "me"
                                                   acct.txtPass.Text = "secret" : acct.chkWav.Checked = False
                                               End If
                                               acct.txtSvr.Text = sServer : acct.txtPort.Text = "110"
                                               acct.btnOK.PerformClick()
                                           End If
                                       End Sub)
            myEml.mnuNew.PerformClick()
            Assert.Equal(1, iNotices)
            ' Ticking chkOpt saved "Ignore" in EmlInfo, so the notice does not come back when the
            ' account is edited.
            Assert.Equal("Ignore", db.RunSQL("SELECT VarVal FROM tblVars WHERE VarNm='EmlInfo'", True))
            Assert.Equal("Work - Waiting for next Email Check", myEml.lvwEml.Items(0).Text)
            Dim ht As Hashtable = db.DeSer("Eml(Work)", "Objs")
            Assert.Equal("mail.example.test", ht("txtSvr.Text"))
            ' The stored password differs from the typed one, so it is not kept as plain text.
            Assert.NotEqual("secret", ht("txtPass.Text"))

            ' The callback now enters this server, so the properties dialog saves a changed value.
            sServer = "pop.example.test"
            myEml.lvwEml.Items(0).Selected = True
            myEml.lvwEml.FocusedItem = myEml.lvwEml.Items(0)
            myEml.mnuProp.PerformClick()
            Assert.Equal("pop.example.test", db.DeSer("Eml(Work)", "Objs")("txtSvr.Text"))
            Assert.Equal(1, iNotices)

            myEml.lvwEml.Items(0).Selected = True
            myEml.mnuDelete.PerformClick()
            Assert.Equal(0, myEml.lvwEml.Items.Count)
            ' Deleting the account also removes its stored properties.
            Assert.Null(db.DeSer("Eml(Work)", "Objs"))
        End Using
        myEml.Close()
    End Sub
    <Fact>
    Public Sub ReadMailRunsTheAccountsMethodFromTheListAndFromThePopUp()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sApp As String = Path.Combine(sDir, "reader.sh"), sRan As String = Path.Combine(sDir, "ran")
        ' Each run of the script adds one "read" line, so the line count tells how many times it
        ' ran.
        File.WriteAllText(sApp, "#!/bin/sh" & vbLf & "echo read >> " & sRan & vbLf)
        Process.Start("chmod", "+x " & sApp).WaitForExit()
        AddAccount("Reader", "POP", 110)
        Dim db As New clsDB
        Dim ht As Hashtable = db.DeSer("Eml(Reader)", "Objs")
        ' The read method is changed straight in the stored properties to open the script.
        ht("cboRead.Text") = "Open Application..." : ht("txtRead.Text") = sApp
        db.ReSer(ht, "Eml(Reader)", "Objs")

        myEml = New frmEml
        myEml.Show()
        myEml.lvwEml.Items(0).Selected = True
        myEml.lvwEml.FocusedItem = myEml.lvwEml.Items(0)
        myEml.mnuRead.PerformClick()
        WaitFor(Function() File.Exists(sRan))
        myEml.Close()

        myMain = New frmMain
        ' Reading Handle creates the main form's window handle without showing the form.
        Dim h As IntPtr = myMain.Handle
        myMain.ShowNtfy("Reader: 1 new message(s)." & vbLf & "Click here to read.", "Reader")
        Dim link As LinkLabel = Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.OfType(Of LinkLabel)).First(Function(l) l.Text.Contains("Reader: 1 new"))
        ' OnLinkClicked is protected, so it is called through reflection with the label's first
        ' link.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
        ' A second line shows that the pop-up link ran the same read method as the menu.
        WaitFor(Function() File.ReadAllLines(sRan).Length = 2)
        myMain = Nothing
        Directory.Delete(sDir, True)
    End Sub
End Class
