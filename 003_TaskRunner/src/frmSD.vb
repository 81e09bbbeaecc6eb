' Runs TaskRunner's exit sequence on a background thread while this form shows progress and lets
' the user choose how the session ends. Load picks a default choice and starts TRShutDown.
' TRShutDown queues the tasks scheduled for shutdown and starts the scheduler and task-handler
' threads when needed. It then waits until no task is queued or running, counts down, and calls
' TRExit with a code chosen by the selected option. The Abort button either kills the task named
' in lblTsk or aborts the whole shutdown thread, and WndProc intercepts the session-end query
' while shutdown tasks are pending.
Imports Microsoft.VisualBasic.ControlChars
Public Class frmSD
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Global Variables..."
    ''' <summary>
    ''' Background thread running TRShutDown. Load starts it only while this is Nothing. Both
    ''' TRShutDown's Finally and the cancel branch of btnAbort_Click clear it, and that branch also
    ''' aborts its thread.
    ''' </summary>
    Private thrSD As modFunc.BGWThread
#End Region

#Region "Methods..."
    Private Sub TRShutDown()
        Dim myTS As New modFunc.clsTS
        Dim mySR As New modFunc.clsSR
        Dim myDB As New modFunc.clsDB
        Dim myMsc As New modFunc.clsMisc
        Dim dt As DataTable
        Dim ht, htTask As Hashtable
        Dim strRT As String
        Dim intCnt As Integer
        Dim ex As Exception

        Try
            ' Selects shutdown-scheduled tasks that are not deactivated, compared
            ' case-insensitively through LOWER. Column 0 is used as the task name, and column 1 is
            ' passed on to AddTask.
            dt = myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", False)
            If Not dt Is Nothing Then
                Try
                    ht = myDB.DeSer("Options", "Objs")
                    If Not ht Is Nothing Then
                        If CBool(ht.Item("chkSDCfm.Checked")) Then
                            ' Answering No leaves the inner Try before anything is queued, but the
                            ' wait loop below still runs for tasks already in dtTasks.
                            If MsgBox("Tasks are scheduled to run at shutdown. Would you like them to run?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Try
                        End If
                    End If
                    For intCnt = 0 To dt.Rows.Count - 1
                        ' Tasks already in the queue are skipped, so a shutdown task is not added
                        ' twice.
                        If Not myTS.TaskExists(CStr(dt.Rows(intCnt).Item(0))) Then
                            htTask = myDB.DeSer("Tsk(" & dt.Rows(intCnt).Item(0) & ")", "Objs")
                            strRT = myTS.GetRunTime(htTask, #5/10/1976#)
                            ' Single quotes in the name are doubled, so it's becomes it''s inside
                            ' the SQL literal. NextRun and the Queued status are written before
                            ' the task is added.
                            myDB.RunSQL("UPDATE tblTS SET NextRun='" & strRT & "', Status='Queued.' WHERE LOWER(ItmNm)='" & Replace(LCase(dt.Rows(intCnt).Item(0)), "'", "''") & "'", True)
                            ' The wait flag comes from the chkWait option stored in the task's own
                            ' settings.
                            myTS.AddTask(dt.Rows(intCnt).Item(0), dt.Rows(intCnt).Item(1), "by TaskRunner.", CBool(htTask.Item("chkWait.Checked")))
                            ' A schedule window, when one exists, refreshes its entry for this
                            ' task.
                            If Not mySch Is Nothing Then mySch.ItemRefresh(dt.Rows(intCnt).Item(0))
                        End If
                    Next

                    ' Each thread is started only if its field is Nothing, so a scheduler or
                    ' handler that is already running is reused rather than duplicated.
                    If dtTasks.Rows.Count > 0 Then
                        If thrSch Is Nothing Then
                            thrSch = New modFunc.BGWThread(AddressOf myTS.TaskSch)
                            thrSch.Start()
                        End If
                        If thrTH Is Nothing Then
                            thrTH = New modFunc.BGWThread(AddressOf myTS.TaskHndlr)
                            thrTH.Start()
                        End If
                        dt = Nothing
                    End If
                Catch ex
                    myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
                    MsgBox("Shutdown Tasks failed to load." & Chr(10) & Chr(10) & "Details: " & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If

            ''wait for tasks to finish
            If dtTasks.Rows.Count > 0 Then
                Dim strRow As String
                ' Restores the form so the user can see which task is being waited on.
                Me.Invoke(New MethodInvoker(Sub() Me.WindowState = FormWindowState.Normal))
                ' Polls once a second until no task is Queued, Active or Running. This blocks only
                ' the background thread.
                While 1 = 1
                    ' Returns the first matching task's name, or Nothing once none remain, which
                    ' ends the loop. Invoke waits for the UI thread, so the label shows this
                    ' pass's value of strRow.
                    strRow = CStr(myTS.GetTasks(modFunc.clsTS.GetTaskTypes.GetFirstName, "Status IN ('Queued','Active','Running')"))
                    If strRow Is Nothing Then Exit While
                    Me.Invoke(New MethodInvoker(Sub() lblTsk.Text = strRow))
                    Threading.Thread.Sleep(1000)
                End While
            End If

            ' The countdown is skipped only when Tag is -1 and no running task was ever shown,
            ' because lblTsk keeps "None" then. Otherwise the loop counts 5, 4, 3, 2, 1, giving
            ' the user five seconds to change the choice or cancel. The controls are changed on
            ' the form's own thread, where the Abort button reads them.
            If Not (Me.Tag = -1 And lblTsk.Text = "None") Then
                'show form
                Me.Invoke(New MethodInvoker(Sub()
                                                Me.WindowState = FormWindowState.Normal
                                                lblTsk.Text = "None"
                                                btnAbort.Text = "Cancel Shutdown"
                                            End Sub))
                ' Invoke is synchronous, so the captured intCnt shown on the form matches the
                ' current count.
                For intCnt = 5 To 1 Step -1
                    Me.Invoke(New MethodInvoker(Sub() lblSts.Text = "TaskRunner will exit in... " & CStr(intCnt)))
                    System.Threading.Thread.Sleep(1000)
                Next
            End If

            ' The chosen option is saved for the next Load to restore, except when rdoET is
            ' selected. Load forces rdoET in the Tag = -1 case.
            If Not rdoET.Checked Then mySR.Save("SD", Me)
            ' Any email thread is aborted before the program exits.
            If Not thrEml Is Nothing Then thrEml.Thread.Abort()
            ' The selected option maps to the code passed to TRExit: rdoET gives -1, rdoLO gives
            ' 0, rdoRS gives 6 and rdoSD gives 12.
            If rdoET.Checked Then
                myMain.TRExit(-1)
            ElseIf rdoLO.Checked Then
                myMain.TRExit(0)
            ElseIf rdoRS.Checked Then
                myMain.TRExit(6)
            ElseIf rdoSD.Checked Then
                myMain.TRExit(12)
            End If
        Catch ex1 As Threading.ThreadAbortException
            'do nothing;
        Catch ex
            ' Any other failure is logged and shown, and then TRExit(-1) is tried. If that also
            ' throws, End stops the program outright.
            myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Try
                myMain.TRExit(-1)
            Catch
                End
            End Try
        Finally
            ht = Nothing
            htTask = Nothing
            ' Clearing thrSD here, which also happens after an abort, lets a later Load start a
            ' new shutdown thread.
            thrSD = Nothing
            myTS.Dispose()
            mySR.Dispose()
            myDB.Dispose()
            myMsc.Dispose()
        End Try
    End Sub
#End Region

#Region "Form Control Methods..."
    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Dim myTS As New modFunc.clsTS
        Dim myDB As New modFunc.clsDB
        Dim myMsc As New modFunc.clsMisc
        Dim dr As DataRow
        Dim ex As Exception

        Try
            ' The button text selects the mode. "Abort Task" kills the task named in lblTsk, and
            ' any other text, such as the "Cancel Shutdown" set before the countdown, cancels the
            ' shutdown.
            If btnAbort.Text = "Abort Task" Then
                ' The button is re-enabled after the Try, including when the user answers No.
                btnAbort.Enabled = False
                If MsgBox("Are you sure you want to abort the current task?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Try
                ' The task row is found by the name shown in lblTsk, with its quotes doubled.
                dr = myTS.GetTasks(modFunc.clsTS.GetTaskTypes.GetFirstRow, "TskNm='" & Replace(lblTsk.Text, "'", "''") & "'")
                If Not dr Is Nothing Then
                    If dr("Status") = "Running" Or dr("Status") = "Active" Then
                        ' The row's Thread value indexes both prcTsk and thrTsk. The process is
                        ' killed first, and a failed kill is only logged so the thread is still
                        ' stopped below.
                        If Not prcTsk(dr("Thread")) Is Nothing Then
                            Try
                                If Not prcTsk(dr("Thread")).ProcessName Is Nothing Then prcTsk(dr("Thread")).Kill()
                            Catch ex
                                myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
                            End Try
                            If Not prcTsk(dr("Thread")) Is Nothing Then prcTsk(dr("Thread")).Dispose()
                        End If
                        If Not thrTsk(dr("Thread")) Is Nothing Then
                            ' The thread is resumed, checking once a second, until it is no longer
                            ' suspended, so that Abort is not raised against a suspended thread.
                            Do While thrTsk(dr("Thread")).Thread.ThreadState = Threading.ThreadState.Suspended Or _
                                     thrTsk(dr("Thread")).Thread.ThreadState = Threading.ThreadState.SuspendRequested
                                thrTsk(dr("Thread")).Thread.Resume()
                                System.Threading.Thread.Sleep(1000)
                            Loop
                            thrTsk(dr("Thread")).Thread.Abort()
                            thrTsk(dr("Thread")) = Nothing
                        End If
                    End If
                    ' The row is marked Done and Canceled even when its status was neither Running
                    ' nor Active, for example a queued task.
                    With dr
                        .Item("Status") = "Done"
                        .Item("Display") = "Canceled."
                    End With
                End If
                ' Makes sure a task-handler thread exists after the abort, starting one if the
                ' field is Nothing.
                If thrTH Is Nothing Then
                    thrTH = New modFunc.BGWThread(AddressOf myTS.TaskHndlr)
                    thrTH.Start()
                End If
            Else
                If MsgBox("Are you sure you want to cancel the shutdown?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Aborting raises ThreadAbortException inside TRShutDown, which swallows it.
                    ' Its Finally then disposes its helpers, so TRExit is never reached.
                    thrSD.Thread.Abort()
                    thrSD = Nothing
                    Me.Close()
                End If
            End If
        Catch ex
            myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        btnAbort.Enabled = True
        dr = Nothing
        myTS.Dispose()
        myDB.Dispose()
        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves all four CheckedChanged events. Each call rebuilds all four fonts, so the
    ''' checked option is bold and the other three are regular.
    ''' </summary>
    Private Sub rdoBold(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoLO.CheckedChanged, rdoSD.CheckedChanged, rdoRS.CheckedChanged, rdoET.CheckedChanged
        If rdoET.Checked Then
            rdoET.Font = New Font(rdoET.Font.FontFamily, rdoET.Font.Size, FontStyle.Bold)
        Else
            rdoET.Font = New Font(rdoET.Font.FontFamily, rdoET.Font.Size, FontStyle.Regular)
        End If
        If rdoSD.Checked Then
            rdoSD.Font = New Font(rdoSD.Font.FontFamily, rdoSD.Font.Size, FontStyle.Bold)
        Else
            rdoSD.Font = New Font(rdoSD.Font.FontFamily, rdoSD.Font.Size, FontStyle.Regular)
        End If
        If rdoRS.Checked Then
            rdoRS.Font = New Font(rdoRS.Font.FontFamily, rdoRS.Font.Size, FontStyle.Bold)
        Else
            rdoRS.Font = New Font(rdoRS.Font.FontFamily, rdoRS.Font.Size, FontStyle.Regular)
        End If
        If rdoLO.Checked Then
            rdoLO.Font = New Font(rdoLO.Font.FontFamily, rdoLO.Font.Size, FontStyle.Bold)
        Else
            rdoLO.Font = New Font(rdoLO.Font.FontFamily, rdoLO.Font.Size, FontStyle.Regular)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim myDB As New modFunc.clsDB
        Dim msgCancel As Message
        Dim myMsc As New modFunc.clsMisc
        Dim ex As Exception

        Try
            If msg.Msg = &H11 Then 'WM_QUERYENDSESSION
                ' The session may end normally only when dtTasks is empty and the shutdown query
                ' returns Nothing. In that case the database is closed and the query is passed on.
                ' And evaluates both sides, so the query runs even when tasks are loaded.
                If dtTasks.Rows.Count = 0 And myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                End If
                ' Otherwise a message with code &H1F goes to the base handler in place of the
                ' query, so the query itself never gets default handling. MenuExit then receives
                ' the query's code.
                msgCancel.Msg = &H1F
                MyBase.WndProc(msgCancel)
                MenuExit(msg.Msg)
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex
            myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        myDB.Dispose()
        myMsc.Dispose()
    End Sub

    Private Sub frmSD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySR As New modFunc.clsSR
        Dim myMsc As New modFunc.clsMisc
        Dim ex As Exception

        Try
            ' A Tag of -1 preselects rdoET and skips Restore. Otherwise rdoSD is the default, and
            ' Restore may replace it with the choice saved on the last exit.
            If Me.Tag = -1 Then
                rdoET.Checked = True
            Else
                rdoSD.Checked = True
                mySR.Restore("SD", Me)
                lblSts.Text = "Waiting for remaining Tasks..."
            End If
            ' The guard keeps a second Load from starting another shutdown thread while one is
            ' still running.
            If thrSD Is Nothing Then
                thrSD = New modFunc.BGWThread(AddressOf TRShutDown)
                thrSD.Start()
            End If
        Catch ex
            myMsc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.CrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        mySR.Dispose()
        myMsc.Dispose()
    End Sub

    Private Sub frmSD_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Disposes the form held in mySD and clears the reference.
        If Not mySD Is Nothing Then
            mySD.Dispose()
            mySD = Nothing
        End If
    End Sub
#End Region

End Class
