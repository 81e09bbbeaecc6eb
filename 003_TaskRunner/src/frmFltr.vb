Public Class frmFltr
    'the filter dialog is very complicated so I need to heavily comment ths code.
#Region ":: Control Events ::"
    Private Sub cboFltr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFltr.SelectedIndexChanged
        'enable disable the add/remove buttons
        UpdtBtns()
    End Sub

    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        'when the selection in the first combobox is changed it affects everything after it in the UI
        'ie - if you choose "file name" rather than dates for the first combobox now you need a name as a criteria and properties such as starts with and contains instead of dates
        'change up the available options based on the selection in cbotype
        cboOpr.Items.Clear()
        If cboType.Text = "File Name" Then
            'toggle visibility for date or name criteria
            cboOpr.Items.AddRange(New String() {"Equals", "Contains", "Starts With", "Ends With"})
            ' txtVal and txtCrit sit at the same location on the form, so visibility decides which
            ' one the user sees.
            txtVal.Visible = False
            cboRng.Visible = False
            txtCrit.Visible = True
            ttpFltr.SetToolTip(txtCrit, "Enter the file name WITHOUT the extension.")
        ElseIf cboType.Text = "File Extension" Then
            cboOpr.Items.AddRange(New String() {"Equals"})
            txtVal.Visible = False
            cboRng.Visible = False
            txtCrit.Visible = True
            ttpFltr.SetToolTip(txtCrit, "Enter the file extension, including the period.")
        Else
            'toggle visibility for date or name criteria
            txtCrit.Visible = False
            txtVal.Visible = True
            cboRng.Visible = True
            cboOpr.Items.AddRange(New String() {"Is Within", "Is Older Than", "Is Newer Than"})

        End If
        'default the comparison option to the first one for the type selection
        cboOpr.SelectedIndex = 0
    End Sub
    Private Sub cboOpr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOpr.SelectedIndexChanged
        'this one is called when the drop down for the second combobox is changed. the filter comparison has changed
        'the third combobox hosts a listing of dates so limit these to the options that fit the comparison
        'only date filters use the list of ranges
        If cboType.Text.EndsWith("Date") Then
            cboRng.Items.Clear()
            If cboOpr.Text = "Is Within" Then
                'show some fixed values only
                cboRng.Items.AddRange(New String() {"Today", "This Week", "This Month", "This Year"})
            ElseIf cboOpr.Text = "Is Older Than" Then
                'older than can use both the fixed ranges and a number of days, weeks, months or years ago
                cboRng.Items.AddRange(New String() {"Today", "This Week", "This Month", "This Year", "Days Ago", "Weeks Ago", "Months Ago", "Years Ago"})
            Else
                'newer than only uses a number of days, weeks, months or years ago
                cboRng.Items.AddRange(New String() {"Days Ago", "Weeks Ago", "Months Ago", "Years Ago"})
            End If
            ' This raises cboRng_SelectedIndexChanged, which enables or clears txtVal to match the
            ' new range.
            cboRng.SelectedIndex = 0 'default it
        End If
    End Sub

    Private Sub cboRng_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRng.SelectedIndexChanged
        'only the "ago" ranges need a number typed in by the user
        If cboType.Text.EndsWith("Date") Then
            If cboRng.Text.EndsWith("Ago") Then
                txtVal.Enabled = True
            Else
                txtVal.Text = ""
                txtVal.Enabled = False
            End If
        End If
    End Sub
#End Region

#Region ":: Private Subs N' Functions"
    ''' <summary>
    ''' sender is used late-bound to reach Text, so this depends on Option Strict being off.
    ''' </summary>
    Private Sub RmvBlanks(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCrit.Leave, txtVal.Leave
        'get rid of spaces and wildcards a user may have typed -- do it as soon as they leave the text box so they can see
        'if they make a mistake they need to see where it is and be able to fix it
        If cboType.Text = "File Extension" Then
            'strip the periods too and put a single one back in front
            sender.Text = sender.Text.Trim.Replace("*", "").Replace(" ", "").Replace(".", "")
            ' The period goes back only if something is left after stripping, so an empty box
            ' stays empty and fails validation.
            If Not sender.Text.Trim = "" Then sender.Text = "." & sender.Text
        Else
            sender.Text = sender.Text.Trim.Replace("*", "").Replace(" ", "")
        End If
    End Sub
    Private Sub UpdtBtns()
        ' Remove is enabled whenever the list has any items, whether or not something is selected.
        If lstFltrs.Items.Count > 0 Then btnRmv.Enabled = True Else btnRmv.Enabled = False
        Dim b As Boolean
        For ndx As Integer = 0 To lstFltrs.Items.Count - 1
            ' The connector is enabled only when a filter of the same Include/Exclude kind already
            ' exists, so the first filter of each group never carries AND/OR.
            If Strings.Left(lstFltrs.Items(ndx), 7) = cboFltr.Text Then b = True : Exit For
        Next
        If b Then cboAOR.Enabled = True Else cboAOR.Enabled = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim myMisc As New modFunc.clsMisc
        Try
            'clean up the criteria before validating it
            RmvBlanks(txtCrit, e)
            ' A double quote is rejected because the criterion is wrapped in quotes in the stored
            ' entry.
            If cboType.Text.StartsWith("File") And (txtCrit.Text = "" Or InStr(txtCrit.Text, Chr(34)) <> 0 Or Not myMisc.IsAlphaNumeric(txtCrit.Text)) Then
                MsgBox("Invalid " & cboType.Text & " filter.", MsgBoxStyle.Exclamation)
                txtCrit.Focus()
                Exit Try
            End If
            ' The extension must contain exactly one period, since the first and last period
            ' positions must match.
            If cboType.Text = "File Extension" And (Not InStr(txtCrit.Text, ".") = InStrRev(txtCrit.Text, ".") Or InStr(txtCrit.Text, ".") = 0) Then
                MsgBox("Invalid File Extension filter.", MsgBoxStyle.Exclamation)
                txtCrit.Focus()
                Exit Try
            End If
            ' The "Ago" ranges need a count other than zero, and txtVal holds at most 3
            ' characters.
            If cboType.Text.EndsWith("Date") And cboRng.Text.EndsWith("Ago") And (txtVal.Text = "" Or txtVal.Text = "0" Or Not IsNumeric(txtVal.Text)) Then
                MsgBox("Invalid Fitler Value.", MsgBoxStyle.Exclamation)
                txtVal.Focus()
                Exit Try
            End If
            ' Example entry is "Exclude: AND modified date is older than (3) days ago". The
            ' removal code depends on the fixed 9-character prefix and 3-character connector.
            Dim status As String = cboFltr.Text & ": " & IIf(cboAOR.Enabled = True, cboAOR.Text, "") & " " & LCase(cboType.Text) & " " & LCase(cboOpr.Text) & " "
            Dim val As String = LCase(cboType.Text) & " " & LCase(cboOpr.Text) & " "
            If cboType.Text.StartsWith("File") Then
                'has to be file name or file extension
                status &= """" & txtCrit.Text & """"
                val &= """" & txtCrit.Text & """"
            Else
                'it is a date just make sure that the combo boxes are accounted for and be done with it
                If cboRng.Text.EndsWith("Ago") Then
                    status &= "(" & txtVal.Text & ") " & LCase(cboRng.Text)
                    val &= "(" & txtVal.Text & ") " & LCase(cboRng.Text)
                Else
                    status &= LCase(cboRng.Text)
                    val &= LCase(cboRng.Text)
                End If
            End If
            If lstFltrs.Items.Contains(status) Then
                MsgBox("That filter already exists for this task.", MsgBoxStyle.Information)
                Exit Try
            Else
                For ndx As Integer = 0 To lstFltrs.Items.Count - 1
                    ' val leaves out the Include/Exclude prefix and the connector, so one
                    ' criterion can't be used in both an include and an exclude filter.
                    If lstFltrs.Items(ndx).EndsWith(val) Then MsgBox("That criteria is already being used in another filter.", MsgBoxStyle.Information) : Exit Try
                Next
            End If
            ' lstFltrs is sorted, so the new entry lands in alphabetical order, which keeps each
            ' Include/Exclude group together.
            lstFltrs.Items.Add(status)
            UpdtBtns()
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' Exit Try jumps here, so myMisc is disposed on every path.
        myMisc.Dispose()
    End Sub
    Private Sub btnRmv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRmv.Click
        Dim myMisc As New modFunc.clsMisc
        Try
            Dim ans As Integer
            ans = MsgBox("Are you sure you want to remove the selected filter(s)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If ans = MsgBoxResult.No Then Exit Try
            If lstFltrs.SelectedItems.Count <> 0 Then
                ' Walk the selected indices from last to first so removing an item doesn't shift
                ' the indices still to be processed.
                For ndx As Integer = lstFltrs.SelectedIndices.Count - 1 To 0 Step -1
                    'if the filter being deleted has no and/or of its own and the next one belongs to the same group, drop the and/or from the next one
                    If lstFltrs.Items.Count - 1 > lstFltrs.SelectedIndices(ndx) Then
                        If Not Trim(Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx)), 9)).StartsWith("OR") And Not Trim(Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx)), 9)).StartsWith("AND") Then
                            ' The first 7 characters are "Include" or "Exclude". lstFltrs is
                            ' sorted, so the next item is in the same group only if it shares that
                            ' prefix.
                            If lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1).StartsWith(Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx)), 1, 7)) Then
                                If Trim(Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 9)).StartsWith("OR") Then
                                    ' Each entry starts with "Include: " or "Exclude: " (9
                                    ' characters), and " OR" and "AND" are both 3 characters at
                                    ' positions 10 to 12, so keeping 1 to 9 and resuming at 13
                                    ' drops the connector. "Include: AND file name equals ""a"""
                                    ' becomes "Include:  file name equals ""a""", the same form an
                                    ' entry has when added with the connector disabled.
                                    lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1) = Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 1, 9) & Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 13)
                                ElseIf Trim(Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 9)).StartsWith("AND") Then
                                    lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1) = Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 1, 9) & Mid(lstFltrs.Items(lstFltrs.SelectedIndices(ndx) + 1), 13)
                                End If
                            End If
                        End If
                    End If
                    lstFltrs.Items.RemoveAt(lstFltrs.SelectedIndices(ndx))
                Next
            End If
            UpdtBtns()
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myMisc.Dispose()
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim myMisc As New modFunc.clsMisc
        Try
            'clear what is there and populate it with what is here now when OK is clicked
            myTask.bdFltrs.Items.Clear()                'drop what is here since everything is accounted for in this form
            ' The task's list is replaced wholesale, so entries removed here are removed from the
            ' task too.
            myTask.bdFltrs.Items.AddRange(lstFltrs.Items)
            Me.Close()
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myMisc.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim msgE As Message
        Dim myDB As New modFunc.clsDB
        Dim myMisc As New modFunc.clsMisc
        Try
            ' Message 17 is the end-of-session query. In the second branch the query itself is
            ' never passed to the base procedure, and MenuExit is given the message number.
            If msg.Msg = 17 Then
                'if there are no tasks in this instance and no active shutdown tasks
                'then the shutdown, hibernate or logoff is allowed here. Don't get in the way.
                If dtTasks.Rows.Count = 0 And myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                End If
                'otherwise hand the request over to the exit routine
                msgE.Msg = 31
                MyBase.WndProc(msgE)
                Call MenuExit(msg.Msg)
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myDB.Dispose()
        myMisc.Dispose()
    End Sub
    Private Sub frmFltr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FTP tasks don't offer Created Date.
        If myTask.bdType.Text = "FTP Download" Or myTask.bdType.Text = "FTP Delete" Then
            cboType.Items.AddRange(New String() {"File Name", "File Extension", "Modified Date"})
        Else
            cboType.Items.AddRange(New String() {"File Name", "File Extension", "Modified Date", "Created Date"})
        End If
        cboAOR.SelectedIndex = 0
        ' This raises UpdtBtns while lstFltrs is still empty, so it runs again after the saved
        ' filters are loaded.
        cboFltr.SelectedIndex = 0
        cboType.SelectedIndex = 0
        cboRng.SelectedIndex = 0
        lstFltrs.Items.AddRange(myTask.bdFltrs.Items)
        UpdtBtns()
    End Sub
#End Region

End Class
