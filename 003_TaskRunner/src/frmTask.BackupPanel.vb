' Manages the task form's source list (bdSrc), where each row is a path plus a type in column 1:
' "File", "Folder" (that folder's own files) or "Full" (the folder with its subfolders). The
' browse handlers collect paths from a local file dialog, the frmBrws browser or a typed URL.
' Before adding, they reject paths that an existing Folder or Full row already covers, and
' SrcCleanup drops rows that a new folder makes redundant. The text of bdType picks the verb used
' in messages and chooses "/" or "\" as the separator for FTP or local paths. Each browse creates
' the shared myBrws field and closes, disposes and clears it after its Try block. Errors are
' written to ErrTrace.log and shown. The rest of the file handles the filter list, the option
' checkboxes and loading the stored default FTP login.
Imports System.IO, System.Text, System.Data, TaskRunner.modFunc, VB = Microsoft.VisualBasic
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region " Code "

#Region " Browse Buttons Click "

    ''' <summary>
    ''' Gathers candidate file paths into al from the FTP browser, a URL prompt or a multi-select
    ''' OpenFileDialog. It then checks them against every existing row and adds the survivors as
    ''' "File" rows. Any Exit Try skips to the cleanup after the Try, so cancelling adds nothing.
    ''' </summary>
    Private Sub bdBrowseFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles bdFile.Click, mnuFile.Click

        Dim oBrws As OpenFileDialog
        Dim al As New ArrayList, a As Integer
        Dim al2 As New ArrayList, sStr As String
        Dim sDir As String, sPath As String, sFTPD As String
        Dim oMsc As New clsMisc

        Try
            ' The verb comes from the suffix of the type, so every type not ending in Backup or
            ' Delete, such as "Web Download", reads "download".
            If bdType.Text.EndsWith("Backup") Then
                sStr = "backup"
            ElseIf bdType.Text.EndsWith("Delete") Then
                sStr = "delete"
            Else
                sStr = "download"
            End If

            ' The FTP browser needs a server and a user. Without them the handler returns focus to
            ' the address box instead of opening it.
            If bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download" Then
                If bdAddr.Text.Trim = "" Or bdUser.Text.Trim = "" Then
                    MsgBox("Please setup the FTP options before trying to browse FTP Files.", _
                        MsgBoxStyle.Exclamation)
                    bdAddr.Focus()
                    Exit Try
                Else
                    myBrws = New frmBrws
                    myBrws.Text = "Select the file(s) to " & sStr & "..."
                    myBrws.BrowseType = "FTP File"
                    myBrws.ShowDialog()
                    If myBrws.DialogResult = DialogResult.Cancel Then Exit Try
                    al.AddRange(myBrws.SelectedPath)
                End If
            ElseIf bdType.Text = "Web Download" Then
                sDir = InputBox("Enter the full URL of the file to be downloaded." & _
                    Chr(10) & Chr(10) & "Reminder: URLs are CASE-sensitive.", "Web Download", "http://")
                If sDir.Trim = "" Then
                    Exit Try
                ElseIf Not sDir.Trim.StartsWith("http://") Or VB.InStr(sDir, ".") = 0 Then
                    MsgBox("Invalid URL.", MsgBoxStyle.Exclamation)
                    Exit Try
                End If
                al.Add(sDir.Trim)
            Else
                oBrws = New OpenFileDialog
                oBrws.Title = "Select the file(s) to be included in the " & sStr & "..."
                oBrws.Filter = "All Files (*.*)|*.*"
                oBrws.Multiselect = True
                If oBrws.ShowDialog = DialogResult.Cancel Then Exit Try
                al.AddRange(oBrws.FileNames)
            End If

            ' Only the directory of the first entry in al is compared with folder rows, while File
            ' rows are matched one path at a time.
            For a = 0 To bdSrc.Items.Count - 1
                ' Once every selection has been dropped as a duplicate, the remaining rows need no
                ' check, and this also keeps al(0) from being read on an empty list.
                If al.Count = 0 Then Exit For

                If bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download" Then
                    sFTPD = "/"
                    ' Path.GetDirectoryName returns backslashes, so FTP paths are turned back to
                    ' slashes. For example, "/pub/a.txt" gives "\pub", which becomes "/pub/".
                    sPath = Replace(Path.GetDirectoryName(al(0)), "\", "/") _
                        & sFTPD
                Else
                    sFTPD = "\"
                    sPath = Path.GetDirectoryName(al(0)) _
                        & sFTPD
                End If

                If bdSrc.Items(a).SubItems(1).Text = "Folder" Then
                    ' A Folder row covers only files directly inside it. Separators are trimmed
                    ' from both ends before comparing, so "C:\Data\x.txt" gives "C:\Data\", which
                    ' trims to "C:\Data" and matches a row "C:\Data".
                    If sPath.Trim("\"c).Trim("/"c) = bdSrc.Items(a).Text Then
                        MsgBox(IIf(al.Count = 1, "That file is ", "Those files are ") _
                            & "already being included in the " & sStr & ".", _
                            MsgBoxStyle.Exclamation)
                        Exit Try
                    End If
                ElseIf bdSrc.Items(a).SubItems(1).Text = "Full" Then
                    ' A Full row covers every depth below it. Adding the separator to the row text
                    ' keeps a row "C:\Data" from matching the file directory "C:\Database\".
                    If sPath.StartsWith(bdSrc.Items(a).Text & sFTPD) Then
                        MsgBox(IIf(al.Count = 1, "That file is ", "Those files are ") _
                            & "already being included in the " & sStr & ".", _
                            MsgBoxStyle.Exclamation)
                        Exit Try
                    End If
                ElseIf bdSrc.Items(a).SubItems(1).Text = "File" Then
                    ' A file already listed on its own is dropped without a message, and the
                    ' others in the selection are still added.
                    If al.Contains(bdSrc.Items(a).Text) Then al.Remove(bdSrc.Items(a).Text)
                End If
            Next a

            For a = 0 To al.Count - 1
                ' Each remaining path becomes a two-column row whose second column marks it as a
                ' single file.
                al2.Add(New ListViewItem(New String() {al(a), "File"}))
            Next

            If al2.Count <> 0 Then
                bdSrc.BeginUpdate()
                bdSrc.Items.AddRange(al2.ToArray(GetType(ListViewItem)))
                bdSrc.EndUpdate()
            End If
        Catch myEx As Exception
            oMsc.LogHndlr("ErrTrace.log", myEx.Message & Chr(13) & Chr(10) & myEx.StackTrace)
            MsgBox(myEx.Message, MsgBoxStyle.Exclamation)
        End Try

        ' The cleanup runs after success, cancel or error alike. myBrws is a form-level field
        ' reused by the other browse handlers, so it is closed and set back to Nothing here.
        If Not oBrws Is Nothing Then
            oBrws.Dispose() : oBrws = Nothing
        End If
        If Not myBrws Is Nothing Then
            myBrws.Close() : myBrws.Dispose() : myBrws = Nothing
        End If
        al = Nothing : oMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Adds folders as "Folder" (own files only) or "Full" (with subfolders). If SrcCleanup throws
    ''' for a selected path, the message is shown and only the folders before it are added.
    ''' </summary>
    Private Sub bdBrowseFolder(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdFldr.Click, mnuFldr.Click

        Dim a As Integer
        Dim sStr As String, al As New ArrayList
        Dim oMsc As New clsMisc

        Try
            If bdType.Text.EndsWith("Backup") Then
                sStr = "backup"
            ElseIf bdType.Text.EndsWith("Delete") Then
                sStr = "delete"
            Else
                sStr = "download"
            End If

            If bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download" Then
                If bdAddr.Text.Trim = "" Or bdUser.Text.Trim = "" Then
                    MsgBox("Please setup the FTP options before trying to browse FTP Folders.", _
                        MsgBoxStyle.Exclamation)
                    bdAddr.Focus()
                    Exit Try
                Else
                    myBrws = New frmBrws
                    myBrws.Text = "Select the folder to " & sStr & "..."
                    myBrws.BrowseType = "FTP Add Folder"
                    myBrws.ShowDialog()
                End If
            Else
                myBrws = New frmBrws
                myBrws.Text = "Select a folder to " & sStr & "..."
                myBrws.BrowseType = "Local Add Folder"
                myBrws.ShowDialog()
            End If

            ' This point is reached only after one of the two dialogs was shown. The FTP branch
            ' with no options set leaves through Exit Try before this line.
            If myBrws.DialogResult = DialogResult.Cancel Then Exit Try

            ' SrcCleanup is called with bChg False, so a folder already listed, or one under a
            ' Full row, throws and stops the loop. Before that, it removes the rows the new folder
            ' makes redundant.
            For a = 0 To UBound(myBrws.SelectedPath)
                SrcCleanup(myBrws.SelectedPath(a), myBrws.SubFolders, _
                    sStr, False, IIf(bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download", True, False))
                ' The browser's SubFolders setting applies to all selected folders at once, making
                ' every one "Full" or every one "Folder".
                al.Add(New ListViewItem(New String() {myBrws.SelectedPath(a), IIf(myBrws.SubFolders, "Full", "Folder")}, -1))
            Next
        Catch ex As Exception
            oMsc.LogHndlr("ErrTrace.log", ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' Folders already checked replace the entries SrcCleanup removed for them.
        bdSrc.BeginUpdate()
        ' This runs even after an exception, because al holds only the folders that passed
        ' SrcCleanup before the failure.
        bdSrc.Items.AddRange(al.ToArray(GetType(ListViewItem)))
        bdSrc.EndUpdate()

        If Not myBrws Is Nothing Then
            myBrws.Close() : myBrws.Dispose() : myBrws = Nothing
        End If
        oMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Validates folder sFl against the list and removes rows it will cover. bSub tells whether sFl
    ''' includes subfolders, sBD is the verb for the message, bChg marks re-typing an existing row
    ''' and bFTP selects "/" instead of "\". Only Full ancestors conflict, so "C:\Data\Sub" may be
    ''' added under a Folder row "C:\Data".
    ''' </summary>
    Private Sub SrcCleanup(ByVal sFl As String, ByVal bSub As Boolean, ByVal sBD As String, _
        ByVal bChg As Boolean, ByVal bFTP As Boolean)
        Dim b As Integer, sPath As String, sFTP As String

        ' The loop walks backwards so that RemoveAt never shifts rows that have not been visited
        ' yet.
        For b = bdSrc.Items.Count - 1 To 0 Step -1
            If bFTP Then
                sFTP = "/"
                sPath = Replace(Path.GetDirectoryName(bdSrc.Items(b).Text), "\", "/") _
                    & sFTP
            Else
                sFTP = "\"
                sPath = Path.GetDirectoryName(bdSrc.Items(b).Text) _
                    & sFTP
            End If

            ' When re-typing a row, that row itself matches sFl and must be skipped rather than
            ' reported as a duplicate.
            If bChg And bdSrc.Items(b).Text = sFl Then
                '// An Item that has to be changed
            ElseIf bdSrc.Items(b).Text = sFl Or _
                ((sFl & sFTP).StartsWith(bdSrc.Items(b).Text & sFTP) _
                And bdSrc.Items(b).SubItems(1).Text = "Full") Then
                ' This is caught by the calling handler, which shows the message. In
                ' bdBrowseFolder it also ends the loop over the selected folders.
                Throw New Exception("The folder: " & sFl _
                    & " is already being included in the " & sBD & ".")
            ElseIf (bSub = False And bdSrc.Items(b).SubItems(1).Text = "File" _
                And sPath = sFl & sFTP) _
                Or (bSub = True And bdSrc.Items(b).Text.StartsWith(sFl & sFTP)) Then
                ' With bSub False, only File rows directly in sFl go. For example, adding
                ' "C:\Data" removes "C:\Data\a.txt" but keeps "C:\Data\Sub\b.txt". With bSub True,
                ' every row below "C:\Data\" goes, including Folder and Full rows.
                bdSrc.Items.RemoveAt(b)
            End If
        Next

    End Sub

    Private Sub bdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdDel.Click, mnuDel.Click
        Dim li As ListViewItem, oMsc As New clsMisc

        Try
            ' Answering No returns before anything is removed. The Exit Sub skips the cleanup at
            ' the end, so oMsc is not disposed on that path.
            If MsgBox("Are you sure you want to delete the selected Item(s)?", _
                MsgBoxStyle.Question + vbYesNo, "Confirm Delete") = vbNo Then Exit Sub

            For Each li In bdSrc.SelectedItems
                bdSrc.Items.Remove(li)
            Next
        Catch ex As Exception
            oMsc.LogHndlr("ErrTrace.log", ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        li = Nothing : oMsc.Dispose()

    End Sub

    ''' <summary>
    ''' While the mouse is held down on bdDel, its image moves to the bottom-right to look pressed.
    ''' ButtonUp moves it back to the centre. sender is late-bound, so the property is resolved at
    ''' run time.
    ''' </summary>
    Private Sub ButtonDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles bdDel.MouseDown
        sender.ImageAlign = ContentAlignment.BottomRight
    End Sub

    Private Sub ButtonUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles bdDel.MouseUp
        sender.ImageAlign = ContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Delete needs a selection. Change is offered only when the focused row is a Folder or Full
    ''' row, because a File row has no folder type to switch.
    ''' </summary>
    Private Sub ctmSrc_Popup(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ctmSrc.Popup

        If bdSrc.Items.Count = 0 Or bdSrc.SelectedItems.Count = 0 Then
            mnuDel.Enabled = False
            mnuChg.Enabled = False
            Exit Sub
        End If

        mnuDel.Enabled = True
        If bdSrc.FocusedItem Is Nothing OrElse bdSrc.FocusedItem.SubItems(1).Text = "File" Then
            mnuChg.Enabled = False
        Else
            mnuChg.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Switches the focused folder row to "Folder" and then removes File rows directly inside it,
    ''' which the row now covers. The new type is written before SrcCleanup runs, so it stays even
    ''' if that call throws.
    ''' </summary>
    Private Sub mnuCFld_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuCFld.Click
        Dim sStr As String
        Dim oMsc As New clsMisc

        Try
            If bdType.Text.EndsWith("Backup") Then
                sStr = "backup"
            ElseIf bdType.Text.EndsWith("Delete") Then
                sStr = "delete"
            Else
                sStr = "download"
            End If

            bdSrc.FocusedItem.SubItems(1).Text = "Folder"
            SrcCleanup(bdSrc.FocusedItem.Text, False, sStr, True, _
                IIf(bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download", True, False))
        Catch myEx As Exception
            oMsc.LogHndlr("ErrTrace.log", myEx.Message & Chr(13) & Chr(10) & myEx.StackTrace)
            MsgBox(myEx.Message, MsgBoxStyle.Exclamation)
        End Try
        oMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Switches the focused row to "Full". SrcCleanup with bSub True then removes every row beneath
    ''' it, since they are now covered.
    ''' </summary>
    Private Sub mnuCFull_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuCFull.Click
        Dim sStr As String
        Dim oMsc As New clsMisc

        Try
            If bdType.Text.EndsWith("Backup") Then
                sStr = "backup"
            ElseIf bdType.Text.EndsWith("Delete") Then
                sStr = "delete"
            Else
                sStr = "download"
            End If

            bdSrc.FocusedItem.SubItems(1).Text = "Full"
            SrcCleanup(bdSrc.FocusedItem.Text, True, sStr, True, _
                IIf(bdType.Text = "FTP Delete" Or bdType.Text = "FTP Download", True, False))
        Catch myEx As Exception
            oMsc.LogHndlr("ErrTrace.log", myEx.Message & Chr(13) & Chr(10) & myEx.StackTrace)
            MsgBox(myEx.Message, MsgBoxStyle.Exclamation)
        End Try
        oMsc.Dispose()
    End Sub

    Private Sub bdSrc_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles bdSrc.ItemMouseHover
        Dim ls As ListViewItem

        ' The tooltip shows the full path from the first column, which may be cut off in the
        ' column's display.
        ls = bdSrc.GetItemAt(e.Item.Position.X, e.Item.Position.Y)
        ls.ToolTipText = ls.SubItems(0).Text
    End Sub

    Private Sub bdSrc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bdSrc.SelectedIndexChanged
        If bdSrc.SelectedItems.Count = 0 Then
            bdDel.Enabled = False
        Else
            bdDel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The sorter is rebuilt on each click. A second click on the same column sets AltSort and
    ''' resets iChk to -1, so a third click sorts as the first did. For example, clicks on column 0
    ''' give normal, AltSort, then normal again. Assigning ListViewItemSorter applies the sort.
    ''' </summary>
    Private Sub bdSrc_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles bdSrc.ColumnClick
        Dim oMsc As New clsMisc
        Dim Sorter As New clsSort

        Try
            If bdSrc.Items.Count = 0 Then Exit Try

            Sorter.Column = e.Column
            Sorter.SortType = CompType.csString

            If iChk = e.Column Then
                Sorter.AltSort = True
                iChk = -1
            Else
                iChk = e.Column
            End If

            bdSrc.ListViewItemSorter = Sorter
        Catch myEx As Exception
            oMsc.LogHndlr("ErrTrace.log", myEx.Message & Chr(13) & Chr(10) & myEx.StackTrace)
            MsgBox(myEx.Message, MsgBoxStyle.Exclamation)
        End Try
        Sorter = Nothing : oMsc.Dispose()
    End Sub

#End Region

#Region " Browse Local Folder to use as Destination for Backup/FTP-BACKUP "

    ''' <summary>
    ''' Picks the destination folder through frmBrws. "FTP Backup" uses the FTP browser and needs
    ''' the address and user first, while every other type browses local folders. The first selected
    ''' path is written to bdDest on the form held by myTask.
    ''' </summary>
    Private Sub bdBrws_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles bdBrws.Click
        Dim oMsc As New clsMisc

        Try
            myBrws = New frmBrws()

            If bdType.Text = "FTP Backup" Then
                If bdAddr.Text.Trim() = "" Or bdUser.Text.Trim() = "" Then
                    MsgBox("Please setup the FTP options before trying to browse " _
                        & "FTP Folders.", MsgBoxStyle.Exclamation)
                    bdAddr.Focus()
                    Exit Try
                Else
                    myBrws.BrowseType = "FTP Dest Folder"
                End If
            Else
                myBrws.BrowseType = "Local Dest Folder"
            End If
            myBrws.Text = "Select the folder to " _
                & "Backup your files to..."

            myBrws.ShowDialog()

            If myBrws.DialogResult = DialogResult.Cancel Then Exit Try

            myTask.bdDest.Text = myBrws.SelectedPath(0)

        Catch myEx As Exception
            oMsc.LogHndlr("ErrTrace.log", myEx.Message & Chr(13) & Chr(10) & myEx.StackTrace)
            MsgBox(myEx.Message, MsgBoxStyle.Exclamation)
        End Try

        If Not myBrws Is Nothing Then
            myBrws.Close() : myBrws.Dispose() : myBrws = Nothing
        End If
        oMsc.Dispose()
    End Sub

#End Region

#Region " Fltr "

    ''' <summary>
    ''' Remove is enabled only when the filter option is on and there is at least one filter to
    ''' remove.
    ''' </summary>
    Private Sub bdFltr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdFltr.CheckedChanged
        If bdFltr.Checked = True Then
            bdFAdd.Enabled = True
            If bdFltrs.Items.Count > 0 Then
                bdFRmv.Enabled = True
            Else
                bdFRmv.Enabled = False
            End If
            bdFltrs.Enabled = True
        Else
            bdFAdd.Enabled = False : bdFRmv.Enabled = False : bdFltrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' After the filter dialog closes, the state of the Remove button is refreshed from the current
    ''' count of bdFltrs.
    ''' </summary>
    Private Sub bdFAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdFAdd.Click
        Dim myFltr As New frmFltr
        myFltr.ShowDialog()
        If Not myFltr Is Nothing Then myFltr.Dispose()
        myFltr = Nothing

        If Me.bdFltrs.Items.Count > 0 Then
            Me.bdFRmv.Enabled = True
        Else
            Me.bdFRmv.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected filters, working from the highest selected index down so that earlier
    ''' indices stay valid. The first character positions of each entry are compared as fixed fields
    ''' by the code below.
    ''' </summary>
    Private Sub bdFRmv_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdFRmv.Click
        Dim intC As Integer, oMsc As New clsMisc

        Try
            If MsgBox("Are you sure you want to remove the selected filter(s)?", _
                MsgBoxStyle.Question + vbYesNo) = vbNo Then Exit Try

            If Me.bdFltrs.SelectedItems.Count <> 0 Then
                For intC = Me.bdFltrs.SelectedIndices.Count - 1 To 0 Step -1
                    ' The last item in the list has no following entry to adjust, so it is simply
                    ' removed.
                    If (Me.bdFltrs.Items.Count - 1) > Me.bdFltrs.SelectedIndices(intC) Then
                        ' The checks below apply only when the selected entry does not begin, from
                        ' character 9, with an OR or AND connective, and the next entry shares its
                        ' first 7 characters.
                        If Not Trim(Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC)), 9)).StartsWith("OR") And _
                            Not Trim(Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC)), 9)).StartsWith("AND") Then
                            If Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1) _
                                .StartsWith(Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC)), 1, 7)) Then
                                If Trim(Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 9)).StartsWith("OR") Then
                                    ' Without the removed entry, the next entry would lead its
                                    ' group, so its connective is cut out. Characters 1–9 are kept
                                    ' and 10–12 are dropped, so "abcdefg: OR x" becomes "abcdefg:
                                    ' x". The AND branch drops the same three positions.
                                    Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1) = Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 1, 9) _
                                        & Mid$(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 13)
                                ElseIf Trim(Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 9)).StartsWith("AND") Then
                                    Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1) = Mid(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 1, 9) _
                                        & Mid$(Me.bdFltrs.Items(Me.bdFltrs.SelectedIndices(intC) + 1), 13)
                                End If
                            End If
                        End If
                    End If
                    ' This removes the selected entry, after its successor, if any, has been
                    ' rewritten.
                    Me.bdFltrs.Items.RemoveAt((Me.bdFltrs.SelectedIndices(intC)))
                Next
            End If
            If Me.bdFltrs.Items.Count > 0 Then
                Me.bdFRmv.Enabled = True
            Else
                Me.bdFRmv.Enabled = False
            End If
        Catch ex As Exception
            oMsc.LogHndlr("ErrTrace.log", ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        oMsc.Dispose()
    End Sub

#End Region

#Region " Options "

    ''' <summary>
    ''' The stamp and compression-level controls apply only when zipping is on.
    ''' </summary>
    Private Sub bdZip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdZip.CheckedChanged
        If bdZip.Checked = True Then
            Me.bdStmp.Enabled = True
            Me.bdZLvl.Enabled = True
            Me.bdLZLvl.Enabled = True
        Else
            Me.bdStmp.Enabled = False
            Me.bdZLvl.Enabled = False
            Me.bdLZLvl.Enabled = False
        End If
    End Sub

    Private Sub bdArc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdArc.CheckedChanged
        If Me.bdArc.Checked = True Then
            Me.bdTArc.Enabled = True
        Else
            Me.bdTArc.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For FTP types, checking the box loads the stored default FTP login from "Options"/"Objs",
    ''' including the decrypted password, and locks the fields. For other types, the box only
    ''' enables manual entry of the user and password.
    ''' </summary>
    Private Sub bdAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles bdAuth.CheckedChanged
        Dim oDB As New clsDB, ht As Hashtable, oCryp As New clsCryp

        If Me.bdType.Text.StartsWith("FTP") Then
            If Me.bdAuth.Checked = True Then
                ht = oDB.DeSer("Options", "Objs")
                If ht Is Nothing Then
                    If MsgBox("No default FTP options are setup. Would you like to set them up now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        MenuOpt("ftp")
                    End If
                    ' Setting Checked here raises this handler again with the box unchecked. That
                    ' pass takes the branch that re-enables the FTP fields.
                    Me.bdAuth.Checked = False
                    Exit Sub
                End If

                ' The stored set exists but has no server address. This is treated the same as
                ' having no stored options.
                If ht("txtFTP.Text") = "" Then
                    If MsgBox("No default FTP options are setup. Would you like to set them up now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        MenuOpt("ftp")
                    End If
                    Me.bdAuth.Checked = False
                    Exit Sub
                End If

                Me.bdAddr.Text = ht("txtFTP.Text")
                Me.bdUser.Text = ht("txtFUser.Text")
                Me.bdPass.Text = oCryp.Decrypt(ht("txtFPass.Text"))
                Me.bdPasv.Checked = ht("chkPasv.Checked")

                Me.bdAddr.Enabled = False
                Me.bdUser.Enabled = False
                Me.bdPass.Enabled = False
                Me.bdPasv.Enabled = False
            Else
                Me.bdAddr.Enabled = True
                Me.bdUser.Enabled = True
                Me.bdPass.Enabled = True
                Me.bdPasv.Enabled = True
            End If
        ElseIf Me.bdAuth.Checked = True Then
            Me.bdUser.Enabled = True
            Me.bdLUser.Enabled = True
            Me.bdPass.Enabled = True
            Me.bdLPass.Enabled = True
            Me.bdUser.Focus()
        Else
            Me.bdUser.Enabled = False
            Me.bdLUser.Enabled = False
            Me.bdPass.Enabled = False
            Me.bdLPass.Enabled = False
        End If
        ht = Nothing
        oDB.Dispose() : oCryp.Dispose()
    End Sub

#End Region

#End Region

End Class
