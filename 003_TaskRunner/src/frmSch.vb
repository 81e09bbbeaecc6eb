''' <summary>
''' Window that lists the scheduled tasks stored in tblTS and lets the user create, edit, clone,
''' run, abort, activate, deactivate and delete them from the menu bar, the context menu and the
''' toolbar. Each action writes to the database through clsDB, then calls ItemRefresh on mySch to
''' reload the affected row, and UpdtBtns to set which commands are enabled for the current
''' selection. Running and aborting also use state held outside the form: the dtTasks table, the
''' prcTsk and thrTsk arrays indexed by a task row's Thread value, and the thrSch and thrTH
''' background threads, which are created only when they are Nothing. In each list row, column 5
''' holds the status text that IsRunning classifies, and column 3 holds the next-run text, where
''' "Deactivated" marks an inactive task. Load restores form settings through clsSR under the key
''' "TS", and Closing saves them under the same key.
''' </summary>
Public Class frmSch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Index of the column last clicked for sorting, or -1. Clicking column 2 sorts normally and
    ''' stores 2. Clicking column 2 again sets AltSort and resets this to -1, so a third click sorts
    ''' normally again. Clicking any other column starts the cycle over for that column.
    ''' </summary>
    Private iClk As Integer = -1

#Region "Menu Handlers"
    Private Sub mnuXTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuXTS.Click
        MenuCls("mySch")
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Passes -1, whereas WndProc passes the incoming message number to MenuExit.
        MenuExit(-1)
    End Sub

    Private Sub mnuTRL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTRL.Click
        MenuTRLog()
    End Sub

    Private Sub mnuTSL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTSL.Click
        MenuTSLog()
    End Sub

    Private Sub mnuEML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEML.Click
        MenuEMLog()
    End Sub

    Private Sub mnuTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTS.Click
        MenuSch()
    End Sub

    Private Sub mnuEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEM.Click
        MenuEMon()
    End Sub

    Private Sub mnuWS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWS.Click
        MenuSrch()
    End Sub

    Private Sub mnuOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpt.Click
        MenuOpt("")
    End Sub

    Private Sub mnuTH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTH.Click
        MenuTH()
    End Sub

    Private Sub mnuOH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOH.Click
        MenuOH()
    End Sub

    Private Sub mnuTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTF.Click
        MenuTF()
    End Sub

    Private Sub mnuAbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbt.Click
        MenuAbout()
    End Sub

#End Region

#Region "Toolbar Button Clicks"
    Private Sub tbrSch_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrSch.ButtonClick
        ' The button's Tag string picks the action. A Tag that matches none of the five values
        ' does nothing.
        Dim myMisc As New clsMisc

        Try
            If e.Button.Tag = "New" Then
                NewTask()
            ElseIf e.Button.Tag = "Prop" Then
                TaskProp()
            ElseIf e.Button.Tag = "Delete" Then
                ItemDel()
            ElseIf e.Button.Tag = "Run" Then
                ManRun()
            ElseIf e.Button.Tag = "Exit" Then
                Me.Close()
            End If
        Catch excp As Exception
            ' As in the other handlers, the message and stack trace go to ErrTrace.log before the
            ' user sees the message, so the form stays open after a failed action.
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        myMisc.Dispose()
    End Sub
#End Region

    Private Sub lvwSch_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwSch.ColumnClick
        Dim myMisc As New clsMisc
        Dim x As New clsSort

        Try
            ' With no rows, the current sorter is left untouched and iClk does not change.
            If 0 = lvwSch.Items.Count Then Exit Try
            x.Column = e.Column
            ' Columns 3 and 4 (Next Run-Time, Last Ended) sort as dates; every other column sorts
            ' as text.
            If 3 = e.Column Or 4 = e.Column Then
                x.SortType = CompType.csDate
            Else
                x.SortType = CompType.csString
            End If
            If iClk = e.Column Then
                x.AltSort = True
                iClk = -1
            Else
                iClk = e.Column
            End If
            ' Assigning a new comparer makes the list re-sort at once, and later calls to
            ' lvwSch.Sort reuse it.
            lvwSch.ListViewItemSorter = x
        Catch excp As Exception
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        x = Nothing
        myMisc.Dispose()
    End Sub

    Private Sub lvwSch_SelectedIndexChanged(ByVal sender As System.Object, ByVal Earg As System.EventArgs) Handles lvwSch.SelectedIndexChanged
        UpdtBtns()
    End Sub

#Region "Menu Events"
    ''' <summary>
    ''' Both the File menu and the context menu recompute their enabled items and labels just before
    ''' they open.
    ''' </summary>
    Private Sub MenuPopup(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuFile.Popup, ctmSch.Popup
        UpdtBtns()
    End Sub

    Private Sub ctmRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmRun.Click, mnuRun.Click
        ManRun()
    End Sub

    Private Sub ctmAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmAbort.Click, mnuAbort.Click
        Dim myTS As New clsTS
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim intLI As Integer
        Dim lvwInfo As ListViewItem
        Dim dRow As DataRow
        Dim excp As Exception

        Try
            If MsgBoxResult.No = MsgBox("Are you sure you want to abort the selected Task(s)?", _
                MsgBoxStyle.Question + MsgBoxStyle.YesNo) Then Exit Try
            ' Walks the selection by index from last to first.
            For intLI = lvwSch.SelectedItems.Count - 1 To 0 Step -1
                lvwInfo = lvwSch.SelectedItems.Item(intLI)
                ' Rows whose status IsRunning rejects are skipped without any message.
                If IsRunning(lvwInfo.SubItems(5).Text) Then
                    ' An empty dtTasks means nothing is queued or running in memory, so the row is
                    ' only marked. Exit Try then leaves the whole loop, and later selected items
                    ' are not visited.
                    If 0 = dtTasks.Rows.Count Then
                        lvwInfo.SubItems(5).Text = "Canceled."
                        Exit Try
                    End If
                    ' The status is written to tblTS and the row refreshed before the kill starts.
                    ' The match lowercases both sides, and single quotes in the name are doubled.
                    myDB.RunSQL("UPDATE tblTS SET Status='Aborting...' WHERE LOWER(" & _
                        "ItmNm)='" & Replace(LCase(lvwInfo.Text), "'", "''") & "'", True)
                    If Not IsNothing(mySch) Then mySch.ItemRefresh(lvwInfo.Text)
                    dRow = myTS.GetTasks(clsTS.GetTaskTypes.GetFirstRow, "TskNm='" & Replace(lvwInfo.Text, "'", "''") & "'")
                    If Not (IsNothing(dRow)) Then
                        ' Only Running or Active entries own a process or thread to stop. Other
                        ' entries found in dtTasks are just marked Done below.
                        If dRow("Status") = "Running" Or dRow("Status") = "Active" Then
                            If Not (IsNothing(prcTsk(dRow("Thread")))) Then
                                ' A failing Kill is logged but not shown, and the process object
                                ' is still disposed afterward.
                                Try
                                    If Not (IsNothing(prcTsk(dRow("Thread")).ProcessName)) Then
                                        prcTsk(dRow("Thread")).Kill()
                                    End If
                                Catch excp
                                    myMisc.LogHndlr("ErrTrace.log", _
                                        excp.Message & vbCrLf & excp.StackTrace)
                                End Try
                                If Not (IsNothing(prcTsk(dRow("Thread")))) Then
                                    prcTsk(dRow("Thread")).Dispose()
                                End If
                            End If
                            If Not (IsNothing(thrTsk(dRow("Thread")))) Then
                                ' A suspended thread is resumed, checking once per second, until
                                ' it is no longer Suspended or SuspendRequested. Only then is
                                ' Abort called.
                                While thrTsk(dRow("Thread")).Thread.ThreadState = Threading.ThreadState.Suspended _
                                   Or thrTsk(dRow("Thread")).Thread.ThreadState = Threading.ThreadState.SuspendRequested
                                    thrTsk(dRow("Thread")).Thread.Resume()
                                    Threading.Thread.Sleep(1000)
                                End While
                                thrTsk(dRow("Thread")).Thread.Abort()
                                ' Clears the slot so later checks on this index see Nothing.
                                thrTsk(dRow("Thread")) = Nothing
                            End If
                        End If
                        ' Marks the in-memory task row as finished, with "Canceled." as its
                        ' display text.
                        With dRow
                            .Item("Status") = "Done"
                            .Item("Display") = "Canceled."
                        End With
                    End If
                    lvwInfo.SubItems(5).Text = "Canceled."
                    ' Starts a TaskHndlr thread only when none exists, so repeated aborts never
                    ' create a second handler.
                    If thrTH Is Nothing Then
                        thrTH = New BGWThread(AddressOf myTS.TaskHndlr)
                        thrTH.Start()
                    End If
                End If
            Next
        Catch excp
            ' Unlike the other handlers, abort failures are shown but not written to ErrTrace.log.
            MsgBox("The Task could not be aborted." & vbCrLf & vbCrLf & "Details: " & _
                excp.Message, MsgBoxStyle.Exclamation)
        End Try

        dRow = Nothing
        lvwInfo = Nothing
        myTS.Dispose()
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub ctmAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmAct.Click, mnuAct.Click
        Dim myTS As New clsTS
        Dim myDB As New clsDB
        Dim lvwInfo As ListViewItem
        Dim myMisc As New clsMisc
        Dim excp As Exception

        lvwInfo = lvwSch.FocusedItem
        Try
            ' With one selected item, the prompt names the action from the focused item's column
            ' 3. With several, a generic prompt is used.
            If 1 = lvwSch.SelectedItems.Count Then
                If MsgBoxResult.No = MsgBox("Are you sure you want to " & _
                   IIf(lvwSch.FocusedItem.SubItems(3).Text = "Deactivated", _
                   "activate", "deactivate") & " the selected Task?", _
                   MsgBoxStyle.Question + MsgBoxStyle.YesNo) Then Exit Try
            ElseIf MsgBoxResult.No = MsgBox("Are you sure you want to " & _
                "Activate/Deactivate the selected Tasks?", _
                MsgBoxStyle.Question + MsgBoxStyle.YesNo) Then
                Exit Try
            End If
            For Each lvwInfo In lvwSch.SelectedItems
                ' Each item is toggled on its own. A deactivated task gets a fresh NextRun from
                ' GetRunTime, using its stored "Tsk(name)" settings and the fixed date literal.
                ' Any other task gets NextRun set to 'Deactivated'. So a selection holding one
                ' active and one deactivated task swaps both states.
                If "Deactivated" = lvwInfo.SubItems(3).Text Then
                    myDB.RunSQL("UPDATE tblTS SET NextRun='" & _
                        myTS.GetRunTime(myDB.DeSer("Tsk(" & lvwInfo.Text & ")", _
                            "Objs"), #5/10/1976#) & "' WHERE LOWER(ItmNm)='" & _
                        Replace(LCase(lvwInfo.Text), "'", "''") & "'", True)
                Else
                    myDB.RunSQL("UPDATE tblTS SET NextRun='Deactivated' WHERE LOWER(ItmNm)='" & Replace(LCase(lvwInfo.Text), "'", "''") & "'", True)
                End If
                If Not (IsNothing(mySch)) Then mySch.ItemRefresh(lvwInfo.Text)
            Next
        Catch excp
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        lvwInfo = Nothing
        myTS.Dispose()
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub ctmDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmDelete.Click, mnuDelete.Click
        ItemDel()
    End Sub

    Private Sub ctmClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmClone.Click
        NewTask(lvwSch.FocusedItem.Text)
    End Sub

    Private Sub ctmProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmProp.Click, mnuProp.Click, lvwSch.DoubleClick
        TaskProp()
    End Sub

    Private Sub ctmNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmNew.Click, mnuNew.Click
        NewTask()
    End Sub
#End Region

    ''' <summary>
    ''' With a task name, reloads only that row from tblTS, matched case-insensitively. Without one,
    ''' clears the list and rebuilds every row in name order. Both paths end by re-sorting with the
    ''' current sorter.
    ''' </summary>
    Public Sub ItemRefresh(Optional ByVal sItm As String = Nothing)
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim al As ArrayList
        Dim dt As DataTable
        Dim lvwInfo As ListViewItem
        Dim intLI As Integer
        Dim intPos As Integer
        Dim thrAbort As Threading.ThreadAbortException
        Dim excp As Exception

        Try
            If Not (sItm Is Nothing) Then
                dt = myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(ItmNm)='" & Replace(LCase(sItm), "'", "''") & "'", False)
                If IsNothing(dt) Then Exit Try
                ' Assigning -1 as the image index leaves the refreshed row with no image.
                intPos = -1
                For Each lvwInfo In lvwSch.Items
                    ' The row is found by exact, case-sensitive text comparison with the first
                    ' column, unlike the lowercased SQL match. If no row matches, nothing changes.
                    If lvwInfo.Text = dt.Rows(0)(0) Then
                        lvwInfo.SubItems(1).Text = CStr(dt.Rows(0)(1))
                        lvwInfo.SubItems(2).Text = CStr(dt.Rows(0)(2))
                        lvwInfo.SubItems(3).Text = dt.Rows(0)(3).ToString
                        lvwInfo.SubItems(4).Text = CStr(dt.Rows(0)(4))
                        ' Columns 3 and 5 use ToString, which turns a database null into an empty
                        ' string. An empty status counts as not running in IsRunning.
                        lvwInfo.SubItems(5).Text = dt.Rows(0)(5).ToString
                        lvwInfo.ImageIndex = intPos
                        Exit For
                    End If
                Next
            Else
                dt = myDB.RunSQL("SELECT * FROM tblTS ORDER BY ItmNm", False)
                ' The list is cleared before the null check, so a query that returns Nothing
                ' leaves the list empty.
                lvwSch.Items.Clear()
                If IsNothing(dt) Then Exit Try

                ' Items are collected first and added in one AddRange call instead of one Add per
                ' row.
                al = New ArrayList
                For intLI = 0 To dt.Rows.Count - 1
                    al.Add(New ListViewItem(New String() {CStr(dt.Rows(intLI)(0)), CStr(dt.Rows(intLI)(1)), _
                        CStr(dt.Rows(intLI)(2)), CStr(dt.Rows(intLI)(3)), _
                        CStr(dt.Rows(intLI)(4)), dt.Rows(intLI)(5).ToString}, -1))
                Next
                lvwSch.Items.AddRange(al.ToArray(GetType(ListViewItem)))
            End If
            lvwSch.Sort()
        Catch thrAbort
        Catch excp
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox("Could not refresh display. Details: " & excp.Message, _
                MsgBoxStyle.Exclamation)
        End Try

        dt = Nothing
        al = Nothing
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub frmSch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvwSch.KeyPress, tbrSch.KeyPress, Me.KeyPress
        If e.KeyChar = Chr(27) Then Me.Close()
    End Sub

    Private Sub NewTask(Optional ByVal sCln As String = "")
        Dim myMisc As New clsMisc

        ' An empty sCln opens the task dialog for a new task. A name opens it as a clone of that
        ' task. The shared myTask is set to Nothing once the modal dialog closes.
        Try
            myTask = New frmTask
            myTask.Clone = sCln
            myTask.ShowDialog()
            If Not (myTask Is Nothing) Then myTask.Dispose()
            myTask = Nothing
            UpdtBtns()
        Catch excp As Exception
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        myMisc.Dispose()
    End Sub

    Public Sub TaskProp()
        Dim myMisc As New clsMisc

        Try
            myTask = New frmTask
            ' Opens the dialog on the focused row's task. The buttons are recomputed after the
            ' dialog closes.
            myTask.CurTask = lvwSch.FocusedItem.Text
            myTask.ShowDialog()
            If Not (myTask Is Nothing) Then myTask.Dispose()
            myTask = Nothing
            UpdtBtns()
        Catch excp As Exception
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        myMisc.Dispose()
    End Sub

    Private Sub ManRun()
        Dim myTS As New clsTS
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim cOpt As Hashtable
        Dim lvwInfo As ListViewItem
        Dim hTask As Hashtable
        Dim excp As Exception

        Try
            ' The prompt appears when no Options object is stored, or when its chkCfm.Checked
            ' entry is true. Exit Sub still runs the Finally block, so the helpers are disposed
            ' either way.
            cOpt = myDB.DeSer("Options", "Objs")
            If Not (cOpt Is Nothing) Then
                If cOpt("chkCfm.Checked") Then
                    If MsgBoxResult.No = MsgBox("Are you sure you want to run the selected " & _
                        "Task(s)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) Then Exit Sub
                End If
            ElseIf MsgBoxResult.No = MsgBox("Are you sure you want to run the selected " & _
                "Task(s)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) Then
                Exit Sub
            End If
            For Each lvwInfo In lvwSch.SelectedItems
                ' Each selected task falls into one of three cases: already in the task list,
                ' deactivated, or queued now.
                If myTS.TaskExists(lvwInfo.Text) Then
                    MsgBox("The Task """ & lvwInfo.Text & """ is already running or queued.", _
                        MsgBoxStyle.Information)
                ElseIf "Deactivated" = lvwInfo.SubItems(3).Text Then
                    MsgBox("The Task """ & lvwInfo.Text & """ has been deactivated. " & _
                        "Please reactivate it before trying to run it.", MsgBoxStyle.Information)
                Else
                    ' Loads the task's stored settings, sets NextRun from GetRunTime and Status to
                    ' 'Queued.', then adds the task with the reason "manually." and its
                    ' chkWait.Checked flag.
                    hTask = myDB.DeSer("Tsk(" & lvwInfo.Text & ")", "Objs")
                    myDB.RunSQL("UPDATE tblTS SET NextRun='" & myTS.GetRunTime(hTask, _
                        #5/10/1976#) & "', Status='Queued.' WHERE LOWER(ItmNm)='" & _
                        Replace(LCase(lvwInfo.Text), "'", "''") & "'", True)
                    myTS.AddTask(lvwInfo.Text, lvwInfo.SubItems(1).Text, "manually.", _
                        hTask("chkWait.Checked"))
                    If Not (IsNothing(mySch)) Then mySch.ItemRefresh(lvwInfo.Text)
                End If
                ' Every visited item is deselected, including those skipped with a message.
                lvwInfo.Selected = False
            Next
            ' The scheduler and handler threads start only if something is in dtTasks, and each
            ' only when none exists yet.
            If 0 < dtTasks.Rows.Count Then
                If IsNothing(thrSch) Then
                    thrSch = New BGWThread(AddressOf myTS.TaskSch)
                    thrSch.Start()
                End If
                If IsNothing(thrTH) Then
                    thrTH = New BGWThread(AddressOf myTS.TaskHndlr)
                    thrTH.Start()
                End If
            End If
        Catch excp
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        Finally
            cOpt = Nothing
            hTask = Nothing
            lvwInfo = Nothing
            myTS.Dispose()
            myDB.Dispose()
            myMisc.Dispose()
        End Try
    End Sub


    Private Sub ItemDel()
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim lvwInfo As ListViewItem

        Try
            If MsgBoxResult.No = MsgBox("Are you sure you want to delete the selected " & _
                "Task(s)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Delete") Then Exit Try
            For Each lvwInfo In lvwSch.SelectedItems
                ' Tasks that IsRunning reports as running or queued are kept, with a message.
                ' Others lose both their tblTS row and their "tsk(name)" settings entry in
                ' tblObjs.
                If IsRunning(lvwInfo.SubItems(5).Text) Then
                    MsgBox("The Task """ & lvwInfo.Text & """ is currently running or in " & _
                        "queue. Please abort the task before trying to delete it.", _
                        MsgBoxStyle.Information)
                Else
                    myDB.RunSQL("DELETE FROM tblTS WHERE LOWER(ItmNm)='" & Replace(LCase(lvwInfo.Text), "'", "''") & "'", True)
                    myDB.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='tsk(" & Replace(LCase(lvwInfo.Text), "'", "''") & ")'", True)
                End If
            Next
            ' A full reload follows, since rows may have been removed.
            ItemRefresh()
            UpdtBtns()
        Catch excp As Exception
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        lvwInfo = Nothing
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub UpdtBtns()
        ' The activate command is enabled for any selection. Its label names the exact action only
        ' when one item is selected and an item has focus.
        If 0 < lvwSch.SelectedItems.Count Then
            mnuAct.Enabled = True
            ctmAct.Enabled = True
            If 1 = lvwSch.SelectedItems.Count And Not (lvwSch.FocusedItem Is Nothing) Then
                If "Deactivated" = lvwSch.FocusedItem.SubItems(3).Text Then
                    mnuAct.Text = "&Activate Task"
                    ctmAct.Text = "&Activate Task"
                Else
                    mnuAct.Text = "De&activate Task"
                    ctmAct.Text = "De&activate Task"
                End If
            Else
                mnuAct.Text = "(De)&activate Task"
                ctmAct.Text = "(De)&activate Task"
            End If
        Else
            mnuAct.Enabled = False
            ctmAct.Enabled = False
        End If

        If 0 = lvwSch.SelectedItems.Count Then
            mnuRun.Enabled = False
            mnuProp.Enabled = False
            mnuAbort.Enabled = False
            mnuDelete.Enabled = False
            ctmRun.Enabled = False
            ctmProp.Enabled = False
            ctmAbort.Enabled = False
            ctmClone.Enabled = False
            ctmDelete.Enabled = False
            tbbRun.Enabled = False
            tbbProp.Enabled = False
            tbbDelete.Enabled = False
        Else
            mnuRun.Enabled = True
            mnuProp.Enabled = True
            mnuAbort.Enabled = True
            mnuDelete.Enabled = True
            ctmRun.Enabled = True
            ctmProp.Enabled = True
            ctmAbort.Enabled = True
            ctmClone.Enabled = True
            ctmDelete.Enabled = True
            tbbRun.Enabled = True
            tbbProp.Enabled = True
            tbbDelete.Enabled = True
        End If
        ' Abort is then decided by the focused item alone: enabled only when something is selected
        ' and the focused row's status counts as running. With no focused item, the value set
        ' above stays.
        If Not (lvwSch.FocusedItem Is Nothing) Then
            If (Not (0 = lvwSch.SelectedItems.Count) And IsRunning(lvwSch.FocusedItem.SubItems(5).Text)) Then
                mnuAbort.Enabled = True
                ctmAbort.Enabled = True
            Else
                mnuAbort.Enabled = False
                ctmAbort.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every status other than the four listed values counts as running, including "Queued." and
    ''' "Aborting...". For example, "Queued." gives True, while "" or "Canceled." gives False.
    ''' </summary>
    Public Function IsRunning(ByVal sSts As String) As Boolean
        If sSts = "Canceled." Or sSts = "Error Occured!" Or sSts = "Failed to Run!" Or _
            sSts = "" Then
            IsRunning = False
        Else
            IsRunning = True
        End If
    End Function

    Protected Overrides Sub WndProc(ByRef msg As Message)
        Dim mySts As Message
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim excp As Exception

        Try
            ' For message number 17, the message reaches the base handler only if dtTasks is empty
            ' and RunSQL returns Nothing for active schedules whose type contains "shutdown". In
            ' that case the database is closed first.
            If 17 = msg.Msg Then
                If 0 = dtTasks.Rows.Count And myDB.RunSQL( _
                    "SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND " & _
                    "LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                End If
                ' Otherwise a new message carrying only the number 31 goes to the base handler,
                ' and MenuExit receives 17.
                mySts.Msg = 31
                MyBase.WndProc(mySts)
                MenuExit(msg.Msg)
            Else
                MyBase.WndProc(msg)
            End If
        Catch excp
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
        End Try

        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub frmSch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySR As New clsSR
        Dim myMisc As New clsMisc
        Dim lvwInfo As ListViewItem
        Dim excp As Exception

        Try
            ' A restore failure is logged and shown, and the form then closes.
            mySR.Restore("TS", Me)
            UpdtBtns()
            For Each lvwInfo In lvwSch.Items
                ' Leftover "Canceled." statuses are blanked when the form loads. Both values count
                ' as not running.
                If "Canceled." = lvwInfo.SubItems(5).Text Then lvwInfo.SubItems(5).Text = ""
            Next
        Catch excp
            myMisc.LogHndlr("ErrTrace.log", excp.Message & vbCrLf & excp.StackTrace)
            MsgBox(excp.Message, MsgBoxStyle.Exclamation)
            Me.Close()
        End Try

        lvwInfo = Nothing
        mySR.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub frmSch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim mySR As New clsSR
        Dim myMisc As New clsMisc

        ' Settings are saved under the same "TS" key used by Load. mySch is then disposed and
        ' cleared so it is Nothing afterward.
        mySR.Save("TS", Me)
        mySR.Dispose()
        If Not (mySch Is Nothing) Then mySch.Dispose()
        mySch = Nothing
        myMisc.MemCleanup()
        myMisc.Dispose()
    End Sub

End Class
