' Checks the task list when the program starts and keeps the in-memory queue of pending tasks.
' StartupChk reads the task table and queues tasks marked to run at start-up. For tasks whose time
' passed while the program was closed, it either queues them or moves their next run forward,
' asking the user at most once per check. Queued tasks go into the shared dtTasks table through
' AddTask, with TaskExists keeping a task from being queued twice. The scheduler and handler
' threads are then started to work through that table, and GetTasks reads it under the same lock.
Imports System.Data.SQLite
Imports System.Net.Mail
Imports System.AppDomain
Imports System.Threading

Partial Module modFunc
	Partial Public Class clsTS
		Implements IDisposable

        ''' <summary>
        ''' Needs dtTasks to exist already, since both the queuing and the thread start read it. Any
        ''' exception is written to the two logs and not raised, so one bad row ends the rest of the
        ''' check.
        ''' </summary>
        Public Sub StartupChk()
            ' bTskOferr makes sure the run-missed-tasks choice is made only once per check;
            ' bTskWasQ records that a start-up task was seen.
            Dim bTskOferr, bRun, bTskWasQ As Boolean
            Dim sDate As String
            Dim conDb As New clsDB
            Dim objMisc As New clsMisc
            Dim dt As DataTable
            Dim dtTm As DateTime
            Dim hOpts, hTskProp As Hashtable
            Dim i As Integer

            Try

                hOpts = CType(conDb.DeSer("Options", "Objs"), Hashtable)

                ' Rows are read by position: 0 is the task name, matched against ItmNm
                ' case-insensitively. 1 is the action handed to AddTask, 2 is the schedule text,
                ' and 3 is the text compared with "On Demand", "Never" and "None". Reordering the
                ' tblTS columns breaks these reads.
                dt = CType(conDb.RunSQL("SELECT * FROM tblTS WHERE LOWER(NextRun)<>'deactivated'", False), DataTable)

                If Not dt Is Nothing Then
                    For i = 0 To dt.Rows.Count - 1
                        ' A start-up task is queued only if it is not already in dtTasks, but
                        ' bTskWasQ is set either way. The GoTo then skips the missed-time check
                        ' for this row.
                        If InStr(dt.Rows(i).Item(2), "Startup,") Then
                            If Not TaskExists(dt.Rows(i).Item(0)) Then
                                hTskProp = CType(conDb.DeSer("Tsk(" & dt.Rows(i).Item(0) & ")", "Objs"), Hashtable)
                                sDate = GetRunTime(hTskProp)
                                ' Quotes are doubled for the SQL literal, so a task named O'Neil
                                ' is matched as 'o''neil'.
                                conDb.RunSQL("UPDATE tblTS SET NextRun='" & sDate & "', Status='Queued.' WHERE LOWER(ItmNm)='" & LCase(Replace(dt.Rows(i).Item(0), "'", "''")) & "'", True)
                                AddTask(dt.Rows(i).Item(0), dt.Rows(i).Item(1), "by TaskRunner.", hTskProp("chkWait.Checked"))
                                If Not mySch Is Nothing Then mySch.ItemRefresh(dt.Rows(i).Item(0))
                            End If
                            bTskWasQ = True
                            GoTo nxtRow
                        End If

                        ' Tasks run on demand, by idle time or never have no missed time to check,
                        ' so they are passed over.
                        If Not dt.Rows(i).Item(3) = "On Demand" And Not dt.Rows(i).Item(3).StartsWith("SS idle for") And Not dt.Rows(i).Item(3) = "Never" Then
                            If Not dt.Rows(i).Item(3) = "None" Then dtTm = RTStart(Nothing, (dt.Rows(i).Item(3)))

                            ' A "None" value counts as due without being parsed and without
                            ' triggering the prompt below.
                            If dtTm < Now Or dt.Rows(i).Item(3) = "None" Then
                                ' Only the first overdue row decides bRun; every later overdue row
                                ' reuses that answer.
                                If Not bTskOferr And Not dt.Rows(i).Item(3) = "None" Then
                                    If hOpts Is Nothing Then
                                        If MsgBox("Tasks were scheduled to run while TaskRunner was closed. Would you like to run them now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                                            bRun = True
                                        Else
                                            bRun = False
                                        End If
                                    Else
                                        ' A missing option, or "Ask to run", shows the prompt.
                                        ' "Always run" and "Don't run" answer without asking. Any
                                        ' other text leaves bRun as it was.
                                        If hOpts("cboRun.Text") Is Nothing Then
                                            If MsgBox("Tasks were scheduled to run while TaskRunner was closed. Would you like to run them now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                                                bRun = True
                                            Else
                                                bRun = False
                                            End If
                                        ElseIf hOpts("cboRun.Text") = "Ask to run" Then 'Rare occurance
                                            If MsgBox("Tasks were scheduled to run while TaskRunner was closed. Would you like to run them now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                                                bRun = True
                                            Else
                                                bRun = False
                                            End If
                                        ElseIf hOpts("cboRun.Text") = "Always run" Then
                                            bRun = True
                                        ElseIf hOpts("cboRun.Text") = "Don't run" Then
                                            bRun = False
                                        End If
                                    End If
                                    bTskOferr = True
                                End If

                                hTskProp = CType(conDb.DeSer("Tsk(" & dt.Rows(i).Item(0) & ")", "Objs"), Hashtable)

                                If bRun Then
                                    ' As with start-up tasks, a task already in the queue is not
                                    ' added again.
                                    If Not TaskExists(dt.Rows(i).Item(0)) Then
                                        sDate = GetRunTime(hTskProp)
                                        conDb.RunSQL("UPDATE tblTS SET NextRun='" & sDate & "', Status='Queued.' WHERE LOWER(ItmNm)='" & LCase(Replace(dt.Rows(i).Item(0), "'", "''")) & "'", True)
                                        AddTask(dt.Rows(i).Item(0), dt.Rows(i).Item(1), "by TaskRunner.", hTskProp("chkWait.Checked"))
                                        If Not mySch Is Nothing Then mySch.ItemRefresh(dt.Rows(i).Item(0))
                                    End If
                                Else
                                    ' A missed run-once task is set to "Never" so it is not
                                    ' offered again. Other tasks get a next time computed from the
                                    ' missed time dtTm, so the schedule moves on from the slot
                                    ' that was skipped.
                                    If CStr(dt.Rows(i).Item(2)).EndsWith("Run Once") Then
                                        conDb.RunSQL("UPDATE tblTS SET NextRun='Never' WHERE LOWER(ItmNm)='" & LCase(Replace(dt.Rows(i).Item(0), "'", "''")) & "'", True)
                                    Else
                                        sDate = GetRunTime(hTskProp, dtTm)
                                        conDb.RunSQL("UPDATE tblTS SET NextRun='" & sDate & "' WHERE LOWER(ItmNm)='" & LCase(Replace(dt.Rows(i).Item(0), "'", "''")) & "'", True)
                                    End If
                                End If
                            End If
                        End If
nxtRow:
                    Next

                    ' The threads are started only when something may have been queued and the
                    ' queue is not empty. A thread that already exists is left running.
                    If bTskWasQ Or bRun Then
                        If dtTasks.Rows.Count > 0 Then
                            If thrSch Is Nothing Then
                                thrSch = New BGWThread(AddressOf TaskSch)
                                thrSch.Start()
                            End If
                            If thrTH Is Nothing Then
                                thrTH = New BGWThread(AddressOf TaskHndlr)
                                thrTH.Start()
                            End If
                        End If
                    End If
                End If

                dt = Nothing
                thrSC = Nothing

            Catch ex As Exception
                objMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
                objMisc.LogHndlr("TRErr.log", "Error occured during Startup Check. Details: " & ex.Message)
            Finally
                hOpts = Nothing
                hTskProp = Nothing
                ' Both helpers are disposed here so this happens on the error path as well.
                conDb.Dispose()
                objMisc.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Matches are sorted by TskNm ascending, so "first" means the alphabetically lowest name.
        ''' The result is Nothing when nothing matches; otherwise it is a name, a single DataRow or
        ''' the whole array, depending on GetTaskType.
        ''' </summary>
        Public Function GetTasks(GetTaskType As GetTaskTypes, sCriteria As String)
            Dim dr As DataRow()
            ' The task threads, the scheduler, the handler and the windows share dtTasks, so each
            ' read and change of it takes this lock.
            SyncLock dtTasks
                dr = dtTasks.Select(sCriteria, "TskNm ASC")
            End SyncLock
            If dr.Length = 0 Then
                Return Nothing
            ElseIf GetTaskType = GetTaskTypes.GetFirstName Then
                Return dr(0)("TskNm")
            ElseIf GetTaskType = GetTaskTypes.GetFirstRow Then
                Return dr(0)
            ElseIf GetTaskType = GetTaskTypes.GetAllRows Then
				Return dr
			End If

		End Function

        Public Function TaskExists(sTask As String) As Boolean
            Dim dr As DataRow()
            SyncLock dtTasks
                ' Quotes are doubled for the DataTable filter syntax, so "Bob's" becomes
                ' TskNm='Bob''s'.
                dr = dtTasks.Select("TskNm='" & Replace(sTask, "'", "''") & "'")
            End SyncLock
            ' A task counts as existing if it has at least one row, whatever that row's status.
            If dr.Length = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Sub AddTask(sTask As String, sTskAct As String, sRunType As String, bWait As Boolean)
            SyncLock dtTasks
                ' The values fill the dtTasks columns in their table order, so a change to that
                ' column layout must be matched here. The task starts with the status "Queued".
                dtTasks.Rows.Add(sTask, sTskAct, "", "Queued", -1, "", "", sRunType, Nothing, False, bWait)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Chooses the shape of the value GetTasks returns: just the name, the first DataRow, or
        ''' every matching row.
        ''' </summary>
        Public Enum GetTaskTypes
            GetFirstName
            GetFirstRow    'returns the first row found with that task name
            GetAllRows
        End Enum

		''' <summary>
		''' Only sets disposedValue. No resources are released, so repeated calls are harmless.
		''' </summary>
		Protected Overridable Overloads Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' SuppressFinalize stops the runtime from finalizing an object that has already been
        ''' disposed.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
		End Sub
	End Class

    Partial Public Class clsEM : Implements IDisposable

        Private disposedValue As Boolean = False        ' To detect redundant calls

    End Class

End Module
