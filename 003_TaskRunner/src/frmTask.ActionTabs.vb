' Holds the action-tab logic of the task editor form: input checks for the backup/delete, process
' monitor, cleanup and notification tabs, plus the handlers that keep each tab's controls
' consistent. Each check returns True only when every rule passes; otherwise it shows a message,
' switches tabMain to the page holding the control, focuses that control and returns Nothing,
' which a Boolean function turns into False. The process monitor handlers query WMI on the local
' or a named machine into pmPick, then copy chosen rows into pmList, which is emptied when the
' machine or type changes unless bRest is set. The email handlers swap in an HTML skeleton, write
' a browser preview and collect attachment paths.
Imports System.Management
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Backup/Delete Tab Code"
    Private Function BDCheck() As Boolean
        ' Trailing separators are trimmed so later comparisons match, e.g. "C:\Backup\" becomes
        ' "C:\Backup". A lone "/" is kept for FTP Backup because trimming it would leave an empty
        ' destination, which the check below refuses.
        If Not (bdType.Text = "FTP Backup" And bdDest.Text = "/") Then bdDest.Text = bdDest.Text.TrimEnd("\"c).TrimEnd("/"c)

        ' The empty-source checks pick their message by the suffix of bdType, so a type ending in
        ' none of Backup, Delete or Download passes with an empty list.
        If bdSrc.Items.Count = 0 And bdType.Text.EndsWith("Backup") Then
            MsgBox("Please select some files or folders to backup.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdFile.Focus()
            Return Nothing
        ElseIf bdSrc.Items.Count = 0 And bdType.Text.EndsWith("Delete") Then
            MsgBox("Please select some files or folders to delete.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdFile.Focus()
            Return Nothing
        ElseIf bdSrc.Items.Count = 0 And bdType.Text.EndsWith("Download") Then
            ' Web downloads are worded as files only; FTP downloads as files or folders.
            MsgBox("Please select some " & IIf(bdType.Text.StartsWith("Web"), "files", "files or folders") & " to download.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdFile.Focus()
            Return Nothing
        End If

        ' A destination is required only while bdDest is enabled, and its existence is tested only
        ' for Local Backup, since Directory.Exists checks the local file system.
        If bdDest.Enabled And bdDest.Text = "" Then
            MsgBox("Please select a destination folder.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdDest.Focus()
            Return Nothing
        ElseIf bdType.Text = "Local Backup" And Not Directory.Exists(bdDest.Text) Then
            MsgBox("The destination folder you selected does not exist.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdDest.Focus()
            Return Nothing
        End If

        ' A username is required for every FTP type and for Web types only when bdAuth is checked;
        ' a password is required only for authenticated Web types, so FTP may run with a blank
        ' password.
        If bdType.Text.StartsWith("FTP") And bdAddr.Text = "" Then
            MsgBox("Please enter an FTP Address.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdAddr.Focus()
            Return Nothing
        ElseIf (bdType.Text.StartsWith("FTP") Or (bdAuth.Checked And bdType.Text.StartsWith("Web"))) And bdUser.Text = "" Then
            MsgBox("Please enter a Username.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdUser.Focus()
            Return Nothing
        ElseIf bdAuth.Checked And bdType.Text.StartsWith("Web") And bdPass.Text = "" Then
            MsgBox("Please enter a Password.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdPass.Focus()
            Return Nothing
        End If

        ' With filtering on, at least one criterion must be present before the FTP-specific filter
        ' rule is checked.
        If bdFltr.Checked And bdFltrs.Items.Count = 0 Then
            MsgBox("Please add at least one filter criterion.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            bdFAdd.Focus()
            Return Nothing
        ElseIf bdFltr.Checked And bdFltrs.Items.Count > 0 Then
            If (bdType.Text = "FTP Download" Or bdType.Text = "FTP Delete") Then
                For CX As Integer = 0 To (bdFltrs.Items.Count - 1)
                    ' InStr returns the match position, and any non-zero position counts as true.
                    ' Created date filters (written lowercase by frmFltr) are refused for FTP
                    ' Download and FTP Delete.
                    If InStr(bdFltrs.Items(CX), "created date") Then
                        MsgBox("You can't have Create Date filters on an " & bdType.Text & " filter.", MsgBoxStyle.Exclamation)
                        tabMain.SelectedIndex = 1
                        bdFRmv.Focus()
                        Return Nothing
                    End If
                Next
            End If
        End If

        ' For Local Backup each source row is checked for overlap with the destination;
        ' SubItems(1) holds the row's mode, "Full", "Folder" or "File".
        If bdType.Text = "Local Backup" Then
            For CX As Integer = 0 To (bdSrc.Items.Count - 1)
                ' Appending "\" to both sides makes the prefix test stop at folder boundaries:
                ' source "C:\Data" with destination "C:\Data\Bak" gives "C:\Data\Bak\" starting
                ' with "C:\Data\" and is refused, while destination "C:\Database" is allowed.
                If bdSrc.Items(CX).SubItems(1).Text = "Full" And (bdDest.Text & "\").StartsWith(bdSrc.Items(CX).Text & "\") Then
                    MsgBox("You can't perform a Full Subfolder Backup if the source and destination are in the same folder.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 1
                    bdDest.Focus()
                    Return Nothing
                ElseIf bdSrc.Items(CX).SubItems(1).Text = "Folder" And bdDest.Text = bdSrc.Items(CX).SubItems(0).Text Then
                    ' The same folder is accepted only when zipping is on and clearing is off; if
                    ' both rules are broken the not-zipping message is the one shown.
                    If Not bdZip.Checked Or bdClr.Checked Then
                        If Not bdZip.Checked Then
                            MsgBox("You can't backup files into the same folder, unless you're zipping them.", MsgBoxStyle.Exclamation)
                        ElseIf bdClr.Checked Then
                            MsgBox("You can't empty the dest folder if the backup files are in the same folder.", MsgBoxStyle.Exclamation)
                        End If
                        tabMain.SelectedIndex = 1
                        bdDest.Focus()
                        Return Nothing
                    End If
                ElseIf bdSrc.Items(CX).SubItems(1).Text = "File" And bdDest.Text = Path.GetDirectoryName(bdSrc.Items(CX).SubItems(0).Text) Then
                    If Not bdZip.Checked Or bdClr.Checked Then
                        If Not bdZip.Checked Then
                            MsgBox("You can't backup files into the same folder, unless you're zipping them.", MsgBoxStyle.Exclamation)
                        ElseIf bdClr.Checked Then
                            MsgBox("You can't empty the dest folder if the backup files are in the same folder.", MsgBoxStyle.Exclamation)
                        End If
                        tabMain.SelectedIndex = 1
                        bdDest.Focus()
                        Return Nothing
                    End If
                End If
            Next
        End If

        Return True
    End Function
#End Region
#Region "Process Monitor Tab Code"
    ''' <summary>
    ''' After relabelling, the picker is reloaded through whichever location handler matches the
    ''' selected radio button, because pmType's text also selects the WMI class queried in LoadPick.
    ''' </summary>
    Private Sub pmType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmType.SelectedIndexChanged
        If pmType.Text = "Process" Then
            pmPickLbl.Text = "Current running processes:"
            pmListLbl.Text = "Processes to Monitor:"
        Else
            pmPickLbl.Text = "Current Windows Services:"
            pmListLbl.Text = "Services to Monitor:"
        End If

        If pmLocal.Checked Then
            pmLocal_CheckedChanged(sender, e)
        Else
            pmRemote_CheckedChanged(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Both radio handlers fire when the choice flips; only the one now checked acts. Any WMI error
    ''' from LoadPick ends up as a message box here.
    ''' </summary>
    Private Sub pmLocal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmLocal.CheckedChanged
        Try
            If pmLocal.Checked Then
                pmNmPnl.Enabled = False
                LoadPick("localhost")
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Private Sub pmRemote_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmRemote.CheckedChanged
        Try
            If pmRemote.Checked Then
                pmNmPnl.Enabled = True
                ' A remote choice with no name clears the picker rather than querying.
                If pmName.Text.Trim <> "" Then
                    LoadPick(pmName.Text.Trim)
                Else
                    pmPick.Items.Clear()
                End If
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' The query class is "Win32_" followed by pmType's text, so "Process" queries Win32_Process;
    ''' the other branch reads DisplayName, Description and Started from each object. Each row gets
    ''' three columns, which AddItems copies as they are.
    ''' </summary>
    Private Sub LoadPick(ByVal sMachine As String)
        pmPick.Items.Clear()
        Dim WMIConn As New WMIConnection()
        WMIConn.MachineName = sMachine
        WMIConn.Connect()
        ' On a failed connection the picker stays empty from the Clear above.
        If Not WMIConn.Connected Then
            MsgBox("Could not reach the Remote Machine: " & pmName.Text, MsgBoxStyle.Exclamation)
            Exit Sub
        Else
            Dim collection As ManagementObjectCollection = WMIConn.RunQuery("Select * From Win32_" & pmType.Text)
            Dim newItem As ManagementObject
            For Each newItem In collection
                If pmType.Text = "Process" Then
                    pmPick.Items.Add(New ListViewItem(New String() {newItem.GetPropertyValue("Name"), newItem.GetPropertyValue("ExecutablePath"), "Running"}))
                Else
                    ' Started is turned into "Running" or "Not Running" so both kinds of row share
                    ' the status column.
                    pmPick.Items.Add(New ListViewItem(New String() {newItem.GetPropertyValue("DisplayName"), newItem.GetPropertyValue("Description"), IIf(newItem.GetPropertyValue("Started") = "True", "Running", "Not Running")}))
                End If
            Next
            pmPick.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            pmPick.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            ' A successful reload empties pmList unless bRest is set, since its entries came from
            ' the previous machine or type. The item count serves as the condition, any non-zero
            ' count being True.
            If Not bRest AndAlso pmList.Items.Count Then pmList.Items.Clear()
        End If
        WMIConn.Dispose()
    End Sub
    ''' <summary>
    ''' Handles both Enter and Leave, so pressing Enter while typing a machine name runs pmApply (a
    ''' reload) instead of btnOK.
    ''' </summary>
    Private Sub ChangeAcceptButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmName.Leave, pmName.Enter
        If pmName.Focused Then
            Me.AcceptButton = pmApply
        Else
            Me.AcceptButton = Me.btnOK
        End If
    End Sub
    Private Sub pmName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmName.TextChanged
        ' Editing the machine name makes both lists stale; pmList is spared while bRest is set.
        If Not pmPick.Items.Count = 0 Then pmPick.Items.Clear()
        If Not bRest AndAlso Not pmList.Items.Count = 0 Then pmList.Items.Clear()
    End Sub
    Private Sub pmApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmApply.Click
        If pmLocal.Checked Then
            pmLocal_CheckedChanged(sender, e)
        Else
            pmRemote_CheckedChanged(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Items are keyed by their text, so a name already in pmList is skipped; several processes
    ''' with the same name collapse to one monitored entry. The new row is found again by key to
    ''' append its path or description and status.
    ''' </summary>
    Private Sub AddItems(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmAdd.Click, pmPick.DoubleClick
        For Each li As ListViewItem In pmPick.SelectedItems
            If Not pmList.Items.ContainsKey(li.Text) Then
                pmList.Items.Add(li.Text, li.Text, -1)
                pmList.Items.Item(pmList.Items.IndexOfKey(li.Text)).SubItems.Add(li.SubItems.Item(1).Text)
                pmList.Items.Item(pmList.Items.IndexOfKey(li.Text)).SubItems.Add(li.SubItems.Item(2).Text)
            End If
        Next
        pmList.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        pmList.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub
    Private Sub RemoveItems(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmRemove.Click, pmList.DoubleClick
        For Each li As ListViewItem In pmList.SelectedItems
            li.Remove()
        Next
        pmList.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        pmList.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub
    Private Sub pmList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmList.SelectedIndexChanged
        ' Remove is enabled only while something in pmList is selected.
        If pmList.SelectedItems.Count = 0 Then pmRemove.Enabled = False Else pmRemove.Enabled = True
    End Sub
    Private Function PMCheck() As Boolean
        If pmRemote.Checked And pmName.Text.Trim = "" Then
            MsgBox("Please enter a Name or IP address for the remote machine.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            pmName.Focus()
            Return Nothing
        ElseIf pmList.Items.Count = 0 Then
            MsgBox("Please select at least one " & pmType.Text.ToLower & " to monitor.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            pmPick.Focus()
            Return Nothing
        ElseIf InStr(pmEmail.Text, "@") = 0 Or InStr(pmEmail.Text, ".") = 0 Then
            MsgBox("Please enter a valid Email Address to send the alerts to.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            pmEmail.Focus()
            Return Nothing
        ElseIf EmailCheck() = False Then
            Return Nothing
        End If

        Return True
    End Function
#End Region
#Region "System Cleanup Tab Code"
    ''' <summary>
    ''' Only scFF's CheckedChanged is wired here; the sender's name is read late-bound. Profiles are
    ''' the subfolders of ApplicationData\Mozilla\Firefox\Profiles.
    ''' </summary>
    Private Sub BrowserPick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scFF.CheckedChanged
        If sender.name = "scFF" And scFF.Checked Then
            Dim strTemp As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Mozilla\Firefox\Profiles\"
            If Directory.Exists(strTemp) Then
                If Directory.GetDirectories(strTemp).Length = 0 Then
                    MsgBox("No Firefox Profiles were found.", MsgBoxStyle.Exclamation)
                    ' Unchecking scFF raises this handler again, which then takes the unchecked
                    ' branch and disables the profile controls.
                    scFF.Checked = False
                Else
                    scLPrf.Enabled = True
                    scPrf.Enabled = True
                    scPrf.Items.Clear()
                    For Each sTemp As String In Directory.GetDirectories(strTemp)
                        ' Only the folder name after the last "\" is listed, e.g.
                        ' "...\Profiles\abcd.default" gives "abcd.default"; the first profile is
                        ' preselected.
                        scPrf.Items.Add(Mid(sTemp, InStrRev(sTemp, "\") + 1))
                    Next
                    scPrf.SelectedIndex = 0
                End If
            Else
                MsgBox("No Firefox Profiles were found.", MsgBoxStyle.Exclamation)
                scFF.Checked = False
            End If
        ElseIf sender.name = "scFF" And scFF.Checked = False Then
            scLPrf.Enabled = False
            scPrf.Enabled = False
        End If

        ' History, cookie and temp options are shared by both browsers; scURL applies only to IE
        ' and scDown only to Firefox.
        If scIE.Checked Or scFF.Checked Then
            scHist.Enabled = True
            scCook.Enabled = True
            scTemp.Enabled = True
            If scIE.Checked Then scURL.Enabled = True Else scURL.Enabled = False
            If scFF.Checked Then scDown.Enabled = True Else scDown.Enabled = False
        ElseIf scIE.Checked = False And scFF.Checked = False Then
            scHist.Enabled = False
            scCook.Enabled = False
            scTemp.Enabled = False
            scURL.Enabled = False
            scDown.Enabled = False
        End If
    End Sub
    Private Sub scDS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scDS.CheckedChanged
        If scDS.Checked Then scTDS.Enabled = True Else scTDS.Enabled = False
    End Sub
    Private Sub scDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scDF.CheckedChanged
        If scDF.Checked Then
            scTDF.Enabled = True
            scMove.Enabled = True
            ' Enabling desktop file cleanup defers to scMove's handler so the folder controls
            ' follow the current move choice.
            scMove_SelectedIndexChanged(sender, e)
        Else
            scTDF.Enabled = False
            scMove.Enabled = False
            scFldr.Enabled = False
            scBrws.Enabled = False
        End If
    End Sub
    Private Sub scMove_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scMove.SelectedIndexChanged
        ' The folder box and browse button are usable only when desktop file cleanup is on and the
        ' move option is chosen.
        If scDF.Checked And scMove.Text = "Move files to:" Then
            scFldr.Enabled = True
            scBrws.Enabled = True
        Else
            scFldr.Enabled = False
            scBrws.Enabled = False
        End If
    End Sub
    Private Sub scBrws_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scBrws.Click
        Dim Logger As New clsMisc
        Try
            myBrws = New frmBrws
            myBrws.Text = "Select a folder to move the files to..."
            myBrws.BrowseType = "Local Folder"
            myBrws.ShowDialog()
            ' Cancel leaves scFldr unchanged; otherwise the first selected path is used.
            If myBrws.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Try
            scFldr.Text = myBrws.SelectedPath(0)
        Catch Error_ As Exception
            Logger.LogHndlr("ErrTrace.log", Error_.Message & vbCrLf & Error_.StackTrace)
            MsgBox(Error_.Message, MsgBoxStyle.Exclamation)
        End Try
        myBrws.Dispose()
        myBrws = Nothing
        Logger.Dispose()
    End Sub
    Private Function SCCheck() As Boolean
        ' At least one action is required; a checked browser then needs one of its own options, IE
        ' from history, cookies, temp or URLs and Firefox from history, cookies, temp or
        ' downloads.
        If Not scIE.Checked And Not scFF.Checked And Not scDS.Checked And Not scDF.Checked And Not scRB.Checked Then
            MsgBox("Please select at least one cleanup action to perform.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scIE.Focus()
            Return Nothing
        ElseIf scIE.Checked And Not scHist.Checked And Not scCook.Checked And Not scTemp.Checked And Not scURL.Checked Then
            MsgBox("Please select at least one Browser cleanup to perform.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scHist.Focus()
            Return Nothing
        ElseIf scFF.Checked And Not scHist.Checked And Not scCook.Checked And Not scTemp.Checked And Not scDown.Checked Then
            MsgBox("Please select at least one Browser cleanup to perform.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scHist.Focus()
            Return Nothing
        ElseIf scDS.Checked And (scTDS.Text.Trim = "" Or Not IsNumeric(scTDS.Text)) Then
            MsgBox("Please enter a valid day value for Desktop shortcut cleanup.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scTDS.Focus()
            Return Nothing
        ElseIf scDF.Checked And (scTDF.Text.Trim = "" Or Not IsNumeric(scTDF.Text)) Then
            MsgBox("Please enter a valid day value for Desktop file cleanup.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scTDF.Focus()
            Return Nothing
        ElseIf scDF.Checked And scMove.Text = "Move files to:" And Not Directory.Exists(scFldr.Text.Trim) Then
            MsgBox("The folder you have entered does not exist.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            scFldr.Focus()
            Return Nothing
        End If

        Return True
    End Function
#End Region
#Region "Run Task Code"
#Region "Notification Code"
    Private Function RNCheck() As Boolean
        ' Message text is required only for the pop-up and email methods that are checked.
        If chkCPop.Checked And rnPop.Text.Trim = "" Then
            MsgBox("Please enter a message to display in the Pop-up.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            rnPop.Focus()
            Return Nothing
        ElseIf chkCEml.Checked And rnEml.Text.Trim = "" Then
            MsgBox("Please enter a message to include in the email.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            rnEml.Focus()
            Return Nothing
        End If

        ' Completion notification must be on with at least one of email, pop-up or sound; this
        ' message switches tabMain to page 2 rather than 1.
        If chkCplt.Checked = False Or (chkCEml.Checked = False And chkCPop.Checked = False And chkCWav.Checked = False) Then
            MsgBox("Please select at least one notification method.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 2
            chkCplt.Focus()
            Return Nothing
        End If

        Return True
    End Function
#End Region
    Private Sub seFmt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles seFmt.SelectedIndexChanged
        ' The HTML skeleton is inserted only into a blank body. Switching away clears the body
        ' only when it starts with "<html>", so typed plain text is kept.
        If seFmt.Text = "HTML" Then
            sePrv.Enabled = True
            If seBody.Text.Trim = "" Then
                seBody.Text = "<html>" & vbCrLf & "<body>" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "</body>" & vbCrLf & "</html>"
            End If
        Else
            sePrv.Enabled = False
            If seBody.Text.Trim.StartsWith("<html>") Then seBody.Text = ""
        End If
    End Sub
    ''' <summary>The last HTML preview, kept for the viewer until the editor is disposed.</summary>
    Private sPrvFile As String
    Private Sub sePrv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sePrv.Click
        Dim Logger As New clsMisc
        Dim sFileLoc As String
        Dim W As StreamWriter
        Try
            ' The preview file is named after the task, so tasks with the same name share one file
            ' and each preview replaces the previous one.
            sFileLoc = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData).TrimEnd("\"c) & "\TaskRunner\TRTemp\" & txtName.Text & "-EmlBody.html"
            ' The viewer may start slowly, so the file is deleted when the editor is disposed, not
            ' here.
            sPrvFile = sFileLoc
            ' The temp folder is created on first use; otherwise a stale preview is deleted before
            ' writing.
            If Not Directory.Exists(Path.GetDirectoryName(sFileLoc)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(sFileLoc))
            ElseIf File.Exists(sFileLoc) Then
                File.Delete(sFileLoc)
            End If
            W = New StreamWriter(File.Create(sFileLoc))
            Dim itmX As String
            ' The body is written line by line from the editor's Lines, so the file ends each line
            ' with WriteLine's newline.
            For Each itmX In seBody.Lines
                W.WriteLine(itmX)
            Next
            W.Flush()
            W.Close()
            ' The file is handed to the default handler for .html files.
            Logger.OpenBrowser(sFileLoc)
        Catch Ex As Exception
            Logger.LogHndlr("ErrTrace.log", Ex.Message & vbCrLf & Ex.StackTrace)
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation)
        End Try
        W = Nothing
        Logger.Dispose()
    End Sub
    Private Sub seAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles seAdd.Click
        Dim Logger As New clsMisc
        Try
            Dim ofdAtch As New OpenFileDialog
            Dim AL As New ArrayList
            Dim file As String
            ofdAtch.Title = "Select the file(s) to attach to the email..."
            ofdAtch.Filter = "All Files (*.*)|*.*"
            ' Several files can be picked at once; a path already listed in seAtch, compared as an
            ' exact string, is not added again.
            ofdAtch.Multiselect = True
            If ofdAtch.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Try
            For Each file In ofdAtch.FileNames
                If Not seAtch.Items.Contains(file) Then seAtch.Items.Add(file)
            Next
        Catch Ex As Exception
            Logger.LogHndlr("ErrTrace.log", Ex.Message & vbCrLf & Ex.StackTrace)
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation)
        End Try
        Logger.Dispose()
    End Sub
#End Region
End Class
