' Validates and saves the task editor's contents when OK is pressed, and intercepts one window
' message to decide whether it passes through. The OK handler checks the name, the notification
' settings, the schedule fields and then the action-specific fields in that order. It stops at the
' first failure with a message and moves focus to the offending tab. Only after every check passes
' does it delete the old rows from tblObjs and tblTS, save the form under the new name, compute
' the next run text and insert a fresh tblTS row. The sCurTsk field, Nothing for a new task,
' decides which old rows are removed and whether last run and status are carried over.
Imports System.IO
Imports System.Data.SQLite
Imports System.Collections
Imports System.Windows.Forms.ListView
Imports TaskRunner.modMain
Imports TaskRunner.modFunc
Imports System.ServiceProcess

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every validation runs before any write, so an early Exit Sub leaves both tables untouched.
    ''' The Finally block disposes the four helper objects whether the save completed, stopped early
    ''' or threw.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim objCtl As Object
        Dim mySvcs As New clsTS
        Dim myRegOp As New clsSR
        Dim myDataOp As New clsDB
        Dim myMiscOp As New clsMisc
        Dim htTsk As Hashtable, lvItem As ListViewItem
        Dim sAct As String = Nothing, sDaily As String = Nothing, sOldNm As String, sNexRun As String, sFull As String = Nothing
        Try
            btnOK.Focus()
            ' A failure notification with no email, popup or wav channel is switched off, so an
            ' empty channel set is never stored as enabled. The next line does the same for
            ' completion notifications.
            If chkFEml.Checked = False And chkFPop.Checked = False And chkFWav.Checked = False Then chkFail.Checked = False
            If chkCEml.Checked = False And chkCPop.Checked = False And chkCWav.Checked = False Then chkCplt.Checked = False
            If Trim(txtName.Text) = "" Then
                MsgBox("Please enter a Task name.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 0
                txtName.Focus()
                Exit Sub
            End If
            ' The name is embedded inside single-quoted SQL literals and the Tsk(...) key, so a
            ' quote is refused here rather than escaped.
            If InStr(txtName.Text, "'") > 0 Or InStr(txtName.Text, "\") > 0 _
                Or InStr(txtName.Text, "/") > 0 Or InStr(txtName.Text, ":") > 0 _
                Or InStr(txtName.Text, "*") > 0 Or InStr(txtName.Text, "?") > 0 _
                Or InStr(txtName.Text, """") > 0 Or InStr(txtName.Text, "<") > 0 _
                Or InStr(txtName.Text, ">") > 0 Or InStr(txtName.Text, "|") > 0 Then
                MsgBox("Invalid character in Task Name.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 0
                txtName.Focus()
                Exit Sub
            End If
            ' Because And does not short-circuit, TaskExists is called even when the name is
            ' unchanged. For a new task, sCurTsk is Nothing, which compares as an empty string, so
            ' any typed name counts as a change.
            If sCurTsk <> txtName.Text And mySvcs.TaskExists(sCurTsk) = True Then
                MsgBox("This Task is currently Queued or Running, so you cannot change its name. Please wait.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 0
                txtName.Focus()
                Exit Sub
            End If
            ' The address check only requires an @ and a dot anywhere in the text, so "a.b@c"
            ' passes.
            If chkFEml.Checked = True And (InStr(txtFEml.Text, "@") = 0 Or InStr(txtFEml.Text, ".") = 0) Then
                MsgBox("Please enter a valid Email Address.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 2
                txtFEml.Focus()
                Exit Sub
            End If
            If chkCEml.Checked = True And (InStr(txtCEml.Text, "@") = 0 Or InStr(txtCEml.Text, ".") = 0) Then
                MsgBox("Please enter a valid Email Address.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 2
                txtCEml.Focus()
                Exit Sub
            End If
            ' The wav path must exist at save time. A file removed later is not caught here.
            If chkFWav.Checked = True And File.Exists(txtFWav.Text) = False Then
                MsgBox("The wav file you entered does not exist.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 2
                txtFWav.Focus()
                Exit Sub
            End If
            If chkCWav.Checked = True And File.Exists(txtCWav.Text) = False Then
                MsgBox("The wav file you entered does not exist.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 2
                txtCWav.Focus()
                Exit Sub
            End If
            If chkOver.Checked = True And (InStr(txtOEml.Text, "@") = 0 Or InStr(txtOEml.Text, ".") = 0) Then
                MsgBox("Please enter a valid Email Address.", MsgBoxStyle.Exclamation)
                tabMain.SelectedIndex = 2
                txtOEml.Focus()
                Exit Sub
            End If
            Dim sRec As String
            Dim sSchWin As String = Nothing
            ' Names are compared lowercased, so "Backup" and "backup" collide. A Nothing result is
            ' treated as no match.
            sRec = myDataOp.RunSQL("SELECT ObjNm FROM tblObjs WHERE LOWER(ObjNm)='tsk(" & LCase(Trim(txtName.Text)) & ")'", True)
            Dim sNewNm As String = Nothing
            ' A match on the task's own current name is not a conflict, so saving unchanged or
            ' changing only letter case skips the prompt. On Yes, sNewNm records the other task so
            ' its rows are deleted further down.
            If sRec IsNot Nothing And LCase(sRec) <> "tsk(" & LCase(sCurTsk) & ")" Then
                If MsgBox("That Task Name already exists. Would you like to overwrite it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    sNewNm = Trim(txtName.Text)
                Else
                    tabMain.SelectedIndex = 0
                    txtName.Focus()
                    Exit Sub
                End If
            End If
            If cboSch.Text = "Daily" Then
                ' The hour window is rejected only when its start is later than its end; equal
                ' times pass.
                If chkDHour.Checked = True And dtpDHFrm.Value.TimeOfDay > dtpDHTo.Value.TimeOfDay Then
                    MsgBox("Invalid schedule limitation.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    dtpDHFrm.Focus()
                    Exit Sub
                End If
                If Trim(txtDaily.Text) = "" Then
                    MsgBox("Please enter a Daily value.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    txtDaily.Focus()
                    Exit Sub
                End If
                ' This rejects text that is not numeric, zero or less, and any value containing a
                ' dot.
                If Not IsNumeric(txtDaily.Text) Or Val(txtDaily.Text) <= 0 Or InStr(txtDaily.Text, ".") > 0 Then
                    MsgBox("Please enter a valid Daily value.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    txtDaily.Focus()
                    Exit Sub
                End If
                ' Checkboxes whose names end in Hour, Day or Mth only add the window note. Every
                ' other checked box is a skipped day, prepended with ", ", so "Sun" then "Mon"
                ' gives "Mon, Sun, ". The all-days test below compares one exact string and so
                ' depends on the order grpDaily.Controls is enumerated in.
                For Each objCtl In grpDaily.Controls
                    If TypeOf objCtl Is CheckBox AndAlso objCtl.Checked Then
                        If objCtl.Name.EndsWith("Hour") Or objCtl.Name.EndsWith("Day") Or objCtl.Name.EndsWith("Mth") Then
                            If sSchWin Is Nothing Then sSchWin = " (Schedule Window Applied)"
                        Else
                            sDaily = objCtl.Text & ", " & sDaily
                        End If
                    End If
                Next
                If sDaily = "Sun, Mon, Tue, Wed, Thu, Fri, Sat, " Then
                    MsgBox("You can't skip every day.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    Exit Sub
                End If
                If Trim(sDaily) <> "" Then
                    ' Drops the trailing ", ", e.g. "Mon, Sun, " becomes "Mon, Sun". With txtDaily
                    ' 2, the text reads "Run every 2 " plus the cboDType text, then " except: Mon,
                    ' Sun.".
                    sDaily = Microsoft.VisualBasic.Left(sDaily, Len(sDaily) - 2)
                    sFull = "Run every " & txtDaily.Text & " " & cboDType.Text & " except: " & sDaily & "." & sSchWin
                Else
                    sFull = "Run every " & txtDaily.Text & " " & cboDType.Text & "." & sSchWin
                End If
            ElseIf cboSch.Text = "Weekly" Then
                For Each objCtl In grpWkly.Controls
                    If TypeOf objCtl Is CheckBox AndAlso objCtl.Checked Then
                        If objCtl.Name.EndsWith("Hour") Or objCtl.Name.EndsWith("Day") Or objCtl.Name.EndsWith("Mth") Then
                            If sSchWin Is Nothing Then sSchWin = " (Schedule Window Applied)"
                        Else
                            sDaily = objCtl.Text & ", " & sDaily
                        End If
                    End If
                Next
                ' If only window boxes are checked, sDaily stays Nothing. Without this check, Left
                ' would be called with a length of -2 and throw.
                If sDaily Is Nothing Then
                    MsgBox("Please select at least one day of the week.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    Exit Sub
                End If
                sDaily = Microsoft.VisualBasic.Left(sDaily, Len(sDaily) - 2)
                sFull = "Run every " & cboWkly.Text & " Week(s) on: " & sDaily & "." & sSchWin
            ElseIf cboSch.Text = "Monthly" Then
                If rdoDay.Checked Then
                    sFull = "Run on Day " & cboMthly.Text & " of the month."
                Else
                    sFull = "Run on the " & cboWOM.Text & " " & cboDOM.Text & " of the month."
                End If
            ElseIf cboSch.Text = "One-Time" Then
                ' A time at or before now is refused, and so is one whose formatted time and date
                ' string equals that of now.
                If dtpOnce.Value <= Now Or Format(dtpOnce.Value, sTFmt & " " & sDFmt) = Format(Now, sTFmt & " " & sDFmt) Then
                    MsgBox("Your selected Run Time has already passed. Please select a future date and time.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    dtpOnce.Focus()
                    Exit Sub
                Else
                    sFull = "Run Once"
                End If
            ElseIf cboSch.Text = "On Demand" Then
                sFull = "Run On Demand"
            ElseIf cboSch.Text = "ScreenSaver" Then
                ' Only numeric form is checked here. The value's range is not checked.
                If Not IsNumeric(txtSS.Text) Then
                    MsgBox("Please enter a valid ScreenSaver idle value.", MsgBoxStyle.Exclamation)
                    tabMain.SelectedIndex = 0
                    txtSS.Focus()
                    Exit Sub
                Else
                    sFull = "Run On ScreenSaver"
                End If
            End If
            ' Startup is prefixed after Shutdown, so with both boxes checked the text starts
            ' "Startup, Shutdown, ". WndProc searches SchTyp for the word shutdown.
            If chkSD.Checked = True Then sFull = "Shutdown, " & sFull
            If chkSU.Checked = True Then sFull = "Startup, " & sFull
            ' Each action type has its own check function, and a False result stops the save
            ' before anything is written.
            If cboAct.Text = "Run Executable/Open File" Then
                If ROCheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Backup/Download/Delete" Then
                If BDCheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Monitor Processes/Services" Then
                If PMCheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Perform System Cleanup" Then
                If SCCheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Reminder Notification" Then
                If RNCheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Send an Email" Then
                If SECheck() = False Then Exit Sub
            ElseIf cboAct.Text = "Ping an IP" Then
                If PICheck() = False Then Exit Sub
            End If
            ' The current row and any overwritten task's row are both removed before Save writes
            ' the form under the trimmed name, so a rename leaves nothing under the old name.
            If sCurTsk IsNot Nothing Then myDataOp.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='tsk(" & LCase(sCurTsk) & ")'", True)
            If sNewNm IsNot Nothing Then myDataOp.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='tsk(" & LCase(sNewNm) & ")'", True)
            ' This must precede the next-run step, which reads the task back through DeSer by the
            ' same Tsk(...) key.
            myRegOp.Save("Tsk(" & Trim(txtName.Text) & ")", Me)
            If cboSch.Text = "On Demand" Then
                sNexRun = "On Demand"
            Else
                ' A new task always gets a computed next run. An existing one is recomputed only
                ' when its tblTS row is not marked deactivated; otherwise "Deactivated" is kept.
                ' This reads tblTS before its rows are deleted further down.
                If sCurTsk Is Nothing Then
                    htTsk = myDataOp.DeSer("Tsk(" & Trim(txtName.Text) & ")", "Objs")
                    sNexRun = mySvcs.GetRunTime(htTsk, #5/10/1976#)
                ElseIf myDataOp.RunSQL("SELECT ItmNm FROM tblTS WHERE LOWER(ItmNm)='" & LCase(sCurTsk) & "' AND LOWER(NextRun)='deactivated'", True) Is Nothing Then
                    htTsk = myDataOp.DeSer("Tsk(" & Trim(txtName.Text) & ")", "Objs")
                    sNexRun = mySvcs.GetRunTime(htTsk, #5/10/1976#)
                Else
                    sNexRun = "Deactivated"
                End If
            End If
            If cboAct.Text = "Run Executable/Open File" Then
                If roMeth.Text = "Run Executable" Then
                    sAct = "Run: " & roFile.Text
                Else
                    sAct = "Open: " & roFile.Text
                End If
            ElseIf cboAct.Text = "Backup/Download/Delete" Then
                ' The Backup, Delete or Download suffix is expanded, e.g. "Local Backup" becomes
                ' "Local File Backup". Replace changes every occurrence of the word, not just the
                ' suffix.
                If bdType.Text.EndsWith("Backup") Then
                    sAct = Replace(bdType.Text, "Backup", "File Backup")
                ElseIf bdType.Text.EndsWith("Delete") Then
                    sAct = Replace(bdType.Text, "Delete", "File Delete")
                ElseIf bdType.Text.EndsWith("Download") Then
                    sAct = Replace(bdType.Text, "Download", "File Download")
                End If
            Else
                sAct = cboAct.Text
            End If
            Dim sLast As String, sStatus As String
            If sCurTsk IsNot Nothing Then
                ' LastRun and Status are read from the old row before it is deleted, so an edit
                ' keeps the task's history. An empty LastRun is shown as Never.
                sLast = myDataOp.RunSQL("SELECT LastRun FROM tblTS WHERE LOWER(ItmNm)='" & LCase(sCurTsk) & "'", True)
                If sLast = "" Then sLast = "Never"
                sStatus = myDataOp.RunSQL("SELECT Status FROM tblTS WHERE LOWER(ItmNm)='" & LCase(sCurTsk) & "'", True)
                ' A stored status is kept only while mySch, when open, reports it as running.
                If mySch Is Nothing OrElse mySch.IsRunning(sStatus) = False Then sStatus = ""
            Else
                sLast = "Never"
                sStatus = ""
            End If
            ' The old and overwritten rows are deleted and a single new row is inserted, so each
            ' task name keeps one tblTS row.
            If sCurTsk IsNot Nothing Then myDataOp.RunSQL("DELETE FROM tblTS WHERE LOWER(ItmNm)='" & LCase(sCurTsk) & "'", True)
            If sNewNm IsNot Nothing Then myDataOp.RunSQL("DELETE FROM tblTS WHERE LOWER(ItmNm)='" & LCase(sNewNm) & "'", True)
            ' Each value has its single quotes doubled so it can sit inside the quoted SQL
            ' literals.
            myDataOp.RunSQL("INSERT INTO tblTS (ItmNm,ItmAct,SchTyp,NextRun,LastRun,Status) VALUES('" & Replace(Trim(txtName.Text), "'", "''") & "','" & Replace(sAct, "'", "''") & "','" & Replace(sFull, "'", "''") & "','" & Replace(sNexRun, "'", "''") & "','" & Replace(sLast, "'", "''") & "','" & Replace(sStatus, "'", "''") & "')", True)
            ' mySch is refreshed only when it exists, so its list reflects the new row.
            If mySch IsNot Nothing Then mySch.ItemRefresh(Nothing)
            Me.Close()
        Catch ex As Exception
            ' Any exception is written to ErrTrace.log with its stack trace and then shown. The
            ' form stays open, so the user can retry.
            myMiscOp.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Finally
            htTsk = Nothing : lvItem = Nothing : objCtl = Nothing : sAct = Nothing : sFull = Nothing : sDaily = Nothing : sNexRun = Nothing : sOldNm = Nothing
            mySvcs.Dispose() : myRegOp.Dispose() : myDataOp.Dispose() : myMiscOp.Dispose()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles message &amp;H11 specially: it either substitutes message &amp;H1F and calls
    ''' MenuExit with the original code, or closes the database and passes the message on. All other
    ''' messages go straight to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim myDataOps As New clsDB, myMiscOp As New clsMisc
        Try
            If msg.Msg = &H11 Then
                ' Or does not short-circuit, so the tblTS query runs even when dtTasks already has
                ' rows. Only tasks whose NextRun is not deactivated and whose SchTyp contains
                ' shutdown count.
                If dtTasks.Rows.Count <> 0 Or myDataOps.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) IsNot Nothing Then
                    ' A new Message is built so the base handler receives &H1F instead of the
                    ' original message.
                    Dim myMsg As New System.Windows.Forms.Message()
                    myMsg.Msg = &H1F
                    MyBase.WndProc(myMsg)
                    MenuExit(msg.Msg)
                Else
                    ' The database is closed only on the pass-through branch, before the base
                    ' class handles the message.
                    myDataOps.DBClose()
                    MyBase.WndProc(msg)
                End If
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex As Exception
            myMiscOp.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' Disposal sits outside the Try, so it also runs after an exception has been caught and
        ' shown.
        myDataOps.Dispose() : myMiscOp.Dispose()
    End Sub

End Class
