Partial Module modFunc
Partial Public Class clsTS
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    'Purppose of this module is to handle the task scheduling and do the task handling
    '-----------------------------------------------------------------------------------

    Public Sub TaskSch()
        Dim sTsk As String
        Dim dbTsk As New clsDB
        Dim dicTsk As Hashtable
        Dim myMisc As New clsMisc
        Dim drs() As DataRow
        Dim dr As DataRow
        Dim iVal As Integer
        Dim tsk As Hashtable
        Dim lit As Windows.Forms.ListViewItem

        Try
            'determined to keep running until all tasks have been ran
            While dtTasks.Rows.Count > 0

                'Make the thread that handles the task run tasks
                For iVal = 0 To 9

                    'check if the thread is available to run a new task
                    If thrTsk(iVal) Is Nothing Then

                        'get an array of all tasks queued
                        drs = CType(GetTasks(GetTaskTypes.GetAllRows, "Status='Queued'"), DataRow())

                        'Check if there are no queued tasks, if so exit
                        If drs Is Nothing Then
                            Return
                        End If

                        'loop thru queued tasks
                        For Each dr In drs
                            'Check if there is a task that is running or active.
                            'If so, then don't start new ones - otherwise start them
                            If GetTasks(GetTaskTypes.GetFirstRow, "(Status='Running' OR Status='Active') AND Wait=True") Is Nothing OrElse dr.Item("TskAct") = "Monitor Processes/Services" Then
                                'Get task info
                                sTsk = CStr(dr.Item("TskNm"))
                                tsk = CType(dbTsk.DeSer("Tsk(" & sTsk & ")", "Objs"), Hashtable)

                                'saved task run info to db
                                dbTsk.RunSQL("UPDATE tblTS SET Status='Running...' WHERE LOWER(ItmNm)='" & Replace(LCase(sTsk), "'", "''") & "'", True)
                                'Update schedule UI if displayed
                                If mySch IsNot Nothing Then
                                    mySch.ItemRefresh(sTsk)
                                End If

                                'update task queue
                                SyncLock dtTasks
                                    With dr
                                        .Item("Status") = "Active"
                                        ' RunTask reads this slot number to know which thrTsk and
                                        ' prcTsk entries belong to its task.
                                        .Item("Thread") = iVal
                                    End With
                                End SyncLock

                                'start a thread for the task
                                thrTsk(iVal) = New BGWThread(AddressOf RunTask)

                                'Set the thread priority based on the priority of the task
                                If tsk.Item("cboPri.Text") = "Low" Then
                                    thrTsk(iVal).Priority = Threading.ThreadPriority.BelowNormal
                                ElseIf tsk.Item("cboPri.Text") = "Normal" Then
                                    thrTsk(iVal).Priority = Threading.ThreadPriority.Normal
                                ElseIf tsk.Item("cboPri.Text") = "High" Then
                                    thrTsk(iVal).Priority = Threading.ThreadPriority.Highest
                                End If

                                'run task
                                thrTsk(iVal).Start()

                                'only run one task at a time
                                Exit For
                            End If

                            'if all 10 threads are in use, then wait 1 second and cycle thru the threads again
                            If iVal = 9 Then
                                Threading.Thread.Sleep(1000)
                                iVal = -1
                                Exit For
                            End If
                        Next
                    End If

                Next
            End While
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            Try
                ' Marking the row Done with error text passes it to TaskHndlr as a failure. Any
                ' error in this step is swallowed, so the original error is the one logged.
                With GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTsk, "'", "''") & "'")
                    .Item("Status") = "Done"
                    .Item("Display") = "Error Occured!"
                    .Item("Error") = ex.Message
                End With
            Catch
            End Try
        Finally
            lit = Nothing
            dicTsk = Nothing
            tsk = Nothing
            ' thrSch is cleared on every exit path, including the early Return when nothing is
            ' queued.
            thrSch = Nothing
            dbTsk.Dispose()
            myMisc.Dispose()
        End Try
    End Sub

    Public Sub TaskHndlr()
        Dim dbTsk As New clsDB
        Dim sTDtl As String
        Dim myMisc As New clsMisc
        Dim myEmail As clsEmail
        Dim drs() As DataRow
        Dim dr As DataRow
        Dim tsk As Hashtable
        Dim dicTsk As Hashtable
        Dim sTskNm As String
        Dim sAct As String
        Dim sMsg As String
        Dim sSucf As String
        Dim sFAct As String
        Dim sDisp As String
        Dim lit As Windows.Forms.ListViewItem

        ' The email object is created outside the Try so it is still disposed after a failure.
        myEmail = New clsEmail

        Try
            'determined to keep running until all tasks have been ran
            While dtTasks.Rows.Count > 0

                'get an array of all tasks that need to be handled
                drs = CType(GetTasks(GetTaskTypes.GetAllRows, "Status='Done'"), DataRow())

                'If there are no finished tasks then wait
                If drs Is Nothing Then
                    Threading.Thread.Sleep(1000)
                    Continue While
                End If

                'loop thru all tasks that need to be handled
                For Each dr In drs
                    'get task info
                    With dr
                        sTskNm = CStr(.Item("TskNm"))
                        sAct = CStr(.Item("TskAct"))
                        sDisp = CStr(.Item("Display"))
                        sMsg = CStr(.Item("Error"))
                    End With

                    'get task details
                    tsk = CType(dbTsk.DeSer("Tsk(" & sTskNm & ")", "Objs"), Hashtable)

                    'Get the complete/fail text
                    If tsk.Item("cboAct.Text") = "Run Executable/Open File" Then
                        sSucf = "has been run."
                        sFAct = "failed to run."
                    ElseIf tsk.Item("cboAct.Text") = "Ping an IP" Then
                        sSucf = "completed successfully."
                        sFAct = "failed."
                        ' Only ping tasks set sTDtl. The ping result text then goes into the
                        ' success log and the completion e-mail.
                        sTDtl = CStr(GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")("TskDtl"))
                    Else
                        sSucf = "completed successfully."
                        sFAct = "encountered errors."
                    End If

                    'Check if task was canceled, log accordingly
                    If Not sDisp = "" And Not sDisp = "Canceled." And Not sMsg = "Thread was being aborted." Then
                        myMisc.LogHndlr("TskSch.log", "The Task: """ & sTskNm & """ (Action: """ & sAct & """) " & sFAct & " Details: " & sMsg.Trim)
                    ElseIf sDisp = "Canceled." Then
                        myMisc.LogHndlr("TskSch.log", "The Task: """ & sTskNm & """ (Action: """ & sAct & """) was canceled.")
                    Else
                        myMisc.LogHndlr("TskSch.log", "The Task: """ & sTskNm & """ (Action: """ & sAct & """) " & sSucf & " " & sTDtl)
                    End If

                    'update the db task table with the new run time info
                    dbTsk.RunSQL("UPDATE tblTS SET Status='" & Replace(sDisp, "'", "''") & "', NextRun='" & GetRunTime(tsk, New Date(1976, 5, 10)) & _
                                 "', LastRun='" & Format(Now, sTFmt & " " & sDFmt) & "' WHERE LOWER(ItmNm)='" & Replace(LCase(sTskNm), "'", "''") & "'", True)

                    'Update schedule UI if displayed
                    If mySch IsNot Nothing Then
                        mySch.ItemRefresh(sTskNm)
                    End If

                    'Determine and handle the complete event methods
                    If sDisp = "" And tsk.Item("chkCplt.Checked") Then
                        Try
                            If CBool(tsk.Item("chkCEml.Checked")) Then
                                If tsk.Item("cboAct.Text") = "Reminder Notification" Then
                                    ' Reminder tasks send their own subject, body and priority in
                                    ' place of the standard completion report.
                                    myEmail.TREmail(CStr(tsk.Item("txtCEml.Text")), "", "", sTskNm & " Reminder", CStr(tsk.Item("rnEml.Text")), "", CStr(tsk.Item("rnPri.Text")), "", False)
                                Else
                                    myEmail.TREmail(CStr(tsk.Item("txtCEml.Text")), "", "", sTskNm & " Task Completed", "The Task: """ & sTskNm & """ (Action: """ & sAct & _
                                                    """) " & sSucf & _
                                                    IIf(CBool(tsk.Item("roWeb.Checked")), " It was started on ", " It ended on ") & Format(Now, sDFmt) & " at " & _
                                                    Format(Now, sTFmt) & vbLf & vbLf & sTDtl, "", "Low", "", False)
                                End If
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could not send email for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try

                        Try
                            'if resquested, show popup
                            If CBool(tsk.Item("chkCPop.Checked")) Then
                                If tsk.Item("cboAct.Text") = "Reminder Notification" Then
                                    myMain.ShowNtfy(CStr(tsk.Item("rnPop.Text")), "TRTskRmndPop")
                                Else
                                    myMain.ShowNtfy("The Task: """ & sTskNm & """ " & sSucf & vbLf & "Click here for details.", "TRTskCpltPop")
                                End If
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could display pop-up for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try

                        Try
                            'if resquested, play wave
                            If CBool(tsk.Item("chkCWav.Checked")) Then
                                myMisc.PlayWave(CStr(tsk.Item("txtCWav.Text")))
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could not play wav file: " & tsk.Item("txtCWav.Text") & " for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try

                    'Determine and handle the failed event methods
                    ElseIf Not sDisp = "" And Not sDisp = "Canceled." And Not sMsg = "Thread was being aborted." And tsk.Item("chkFail.Checked") Then
                        Try
                            'if resquested, send email
                            If CBool(tsk.Item("chkFEml.Checked")) Then
                                myEmail.TREmail(CStr(tsk.Item("txtFEml.Text")), "", "", sTskNm & " Task Error Report", "The Task: """ & sTskNm & """ (Action: """ & sAct & _
                                                """) " & sFAct & " See below for error details." & vbCrLf & vbCrLf & _
                                                sMsg.Trim, "", "High", "", False)
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could not send email for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try

                        Try
                            'if resquested, show popup
                            If CBool(tsk.Item("chkFPop.Checked")) Then
                                myMain.ShowNtfy("The Task: """ & sTskNm & """ " & sFAct & vbLf & "Click here for details.", "TRTskFailPop")
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could display pop-up for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try

                        Try
                            'if resquested, play wave
                            If CBool(tsk.Item("chkFWav.Checked")) Then
                                myMisc.PlayWave(CStr(tsk.Item("txtFWav.Text")))
                            End If
                        Catch ex As Exception
                            myMisc.LogHndlr("TskSch.log", "Could not play wav file: " & tsk.Item("txtFWav.Text") & " for Task """ & sTskNm & """. Details: " & ex.Message)
                        End Try
                    End If

                    'empty details for next task
                    sTDtl = ""

                    'remove task from task queue
                    SyncLock dtTasks
                        dtTasks.Select("TskNm='" & Replace(sTskNm, "'", "''") & "'")(0).Delete()
                    End SyncLock

                    'update notify icon tooltip
                    myMisc.UpdateNIC()
                Next
            End While

        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            myMisc.LogHndlr("TskSch.log", "The Task: """ & sTskNm & """ encountered errors. Details: " & ex.Message)
        End Try

        lit = Nothing
        dicTsk = Nothing
        tsk = Nothing
        ' thrTH is cleared once the queue is empty or an error ends the loop.
        thrTH = Nothing
        dbTsk.Dispose()
        myMisc.Dispose()
        myEmail.Dispose()
    End Sub

    Public Sub RunTask()
        Dim dbTsk As New clsDB
        Dim tsk As Hashtable
        Dim sTskNm As String
        Dim myMisc As New clsMisc
        Dim sDisp As String
        Dim iTrd As Integer
        Dim dr As DataRow

        Try
            ' The row is taken and marked Running under the lock, so two task threads started in
            ' quick succession each take a different Active row.
            SyncLock dtTasks
                'get next task
                dr = CType(GetTasks(GetTaskTypes.GetFirstRow, "Status='Active'"), DataRow)

                'If there is no active task then exit
                If dr Is Nothing Then
                    ' RunTask takes the first row whose status is 'Active', not a row by name.
                    Exit Try
                End If

                'get task info
                With dr
                    sTskNm = CStr(.Item("TskNm"))
                    iTrd = CInt(.Item("Thread"))
                    ' Running replaces Active, so this row is not picked up again as the next task
                    ' to start.
                    .Item("Status") = "Running"
                    .Item("Started") = Now
                End With
            End SyncLock

            'update notify icon tooltip
            myMisc.UpdateNIC()


            ' Errors inside the action are caught here so the process slot below is still
            ' disposed.
            Try
                'log task start time
                myMisc.LogHndlr("TskSch.log", "The Task: """ & sTskNm & """" & " was started " & GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")("RunType"))

                'get task details
                tsk = CType(dbTsk.DeSer("Tsk(" & sTskNm & ")", "Objs"), Hashtable)

                'Run task
                RunAct(tsk, iTrd)
            Catch ex As Threading.ThreadAbortException
                sDisp = "Canceled."
                With GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")
                    .Item("Display") = sDisp
                    .Item("Error") = "Thread was being aborted."
                End With
            Catch ex As Exception
                If tsk IsNot Nothing AndAlso tsk.Item("cboAct.Text") = "Run Executable/Open File" Then
                    sDisp = "Failed to Run!"
                Else
                    sDisp = "Error Occured!"
                End If

                With GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")
                    .Item("Display") = sDisp
                    .Item("Error") = ex.Message
                End With
            End Try

            'Dispose of process for task, if there is one
            If prcTsk(iTrd) IsNot Nothing Then
                prcTsk(iTrd).Dispose()
            End If
        Catch ex As Threading.ThreadAbortException
            ' On .NET Framework a ThreadAbortException is raised again at the end of the inner
            ' catch. A cancel therefore also lands here and writes the same Canceled values.
            sDisp = "Canceled."
            With GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")
                .Item("Display") = sDisp
                .Item("Error") = "Thread was being aborted."
            End With
        Catch ex As Exception
            If tsk IsNot Nothing AndAlso tsk.Item("cboAct.Text") = "Run Executable/Open File" Then
                sDisp = "Failed to Run!"
            Else
                sDisp = "Error Occured!"
            End If

            With GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")
                .Item("Display") = sDisp
                .Item("Error") = ex.Message
            End With
        End Try

        Try
            'set task to done and flag that thread is done
            SyncLock dtTasks
                GetTasks(GetTaskTypes.GetFirstRow, "TskNm='" & Replace(sTskNm, "'", "''") & "'")("Status") = "Done"
            End SyncLock
            thrTsk(iTrd) = Nothing
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            ' MsgBox blocks this worker thread until the user closes it.
            MsgBox("An error occured while handling the Task """ & sTskNm & """." & vbCrLf & vbCrLf & "Details: " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        End Try

        tsk = Nothing
        dbTsk.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub RunAct(ByVal tsk As Hashtable, ByVal t As Integer)
        Dim myAct As New Actions

        If tsk.Item("cboAct.Text") = "Run Executable/Open File" Then
            prcTsk(t) = myAct.RunFile(tsk)
            ' With roWeb set, the program runs for roTim seconds and is then killed if it is still
            ' running; e.g. a value of 30 gives a 30000 ms sleep. Otherwise the thread waits for the
            ' program to exit, and the slot stays busy for that whole time. A handler that has
            ' already ended leaves no process to wait for.
            If prcTsk(t) Is Nothing Then
            ElseIf CBool(tsk.Item("roWeb.Checked")) Then
                Threading.Thread.Sleep(CInt(tsk.Item("roTim.Text")) * 1000)
                If Not prcTsk(t).HasExited Then prcTsk(t).Kill()
            Else
                prcTsk(t).WaitForExit()
            End If
        ElseIf tsk.Item("cboAct.Text") = "Backup/Download/Delete" Then
            myAct.BDDRun(tsk)
        ElseIf tsk.Item("cboAct.Text") = "Monitor Processes/Services" Then
            myAct.PSMon(tsk)
        ElseIf tsk.Item("cboAct.Text") = "Perform System Cleanup" Then
            myAct.SysClean(tsk)
        ElseIf tsk.Item("cboAct.Text") = "Reminder Notification" Then
            'do nothing
        ElseIf tsk.Item("cboAct.Text") = "Send an Email" Then
            myAct.SendEmail(tsk)
        ElseIf tsk.Item("cboAct.Text") = "Ping an IP" Then
            myAct.PingIP(tsk)
        ElseIf tsk.Item("cboAct.Text") = "Log Off" Then
            myMain.TRExit(0)
        ElseIf tsk.Item("cboAct.Text") = "Restart" Then
            myMain.TRExit(6)
        ElseIf tsk.Item("cboAct.Text") = "Shut Down" Then
            myMain.TRExit(12)
        ElseIf tsk.Item("cboAct.Text") = "Stand By" Then
            ' SetSuspendState is called with force set to True and wake events left enabled.
            Windows.Forms.Application.SetSuspendState(Windows.Forms.PowerState.Suspend, True, False)
        End If

        myAct = Nothing
    End Sub

End Class
End Module
