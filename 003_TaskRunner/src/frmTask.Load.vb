' Loads the task form's defaults and then, if a task name or clone source is set, replaces them
' with that task's saved settings. It labels the weekday check boxes and day-of-month choices
' starting from a Sunday, seeds pickers, combos and text fields, sets button images, and then
' restores the stored task. FTP credentials come from the stored options when authentication is
' checked. bRest is held True for the whole load and cleared at the end, including after a caught
' error.
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    Private Sub frmTask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim clsS As New clsSR, clsM As New clsMisc

        Try
            bRest = True

            'set weekdays
            Dim dDay As Date = Now
            ' Walks forward to the next Sunday, or stays on today if it is Sunday; on a Wednesday
            ' this adds four days, so index 0 is always Sunday through index 6 Saturday.
            Do Until dDay.DayOfWeek = DayOfWeek.Sunday
                dDay = dDay.AddDays(1)
            Loop
            ' The daily and weekly check boxes share the same abbreviated day names in the current
            ' culture's format.
            chkD0.Text = Format(dDay, "ddd")
            chkW0.Text = Format(dDay, "ddd")
            chkD1.Text = Format(dDay.AddDays(1), "ddd")
            chkW1.Text = Format(dDay.AddDays(1), "ddd")
            chkD2.Text = Format(dDay.AddDays(2), "ddd")
            chkW2.Text = Format(dDay.AddDays(2), "ddd")
            chkD3.Text = Format(dDay.AddDays(3), "ddd")
            chkW3.Text = Format(dDay.AddDays(3), "ddd")
            chkD4.Text = Format(dDay.AddDays(4), "ddd")
            chkW4.Text = Format(dDay.AddDays(4), "ddd")
            chkD5.Text = Format(dDay.AddDays(5), "ddd")
            chkW5.Text = Format(dDay.AddDays(5), "ddd")
            chkD6.Text = Format(dDay.AddDays(6), "ddd")
            chkW6.Text = Format(dDay.AddDays(6), "ddd")

            'set Monthly Days
            For i As Integer = 0 To 6
                ' Full day names fill indexes 0 to 6, and "Day" becomes index 7.
                cboDOM.Items.Add(Format(dDay.AddDays(i), "dddd"))
            Next
            cboDOM.Items.Add("Day")

            'set default form
            dtpTime.CustomFormat = sTFmt
            ' Rebuilding the date drops fractions of a second, so the default run time is the
            ' current whole second plus one hour.
            dtpTime.Value = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second).AddHours(1)
            dtpOnce.CustomFormat = sDFmt & " " & sTFmt
            dtpOnce.Value = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second).AddDays(1)
            ' The default hour window spans the whole day, 00:00 to 23:59.
            dtpDHFrm.CustomFormat = sTFmt : dtpDHFrm.Value = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
            dtpDHTo.CustomFormat = sTFmt : dtpDHTo.Value = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 0)
            cboAct.SelectedIndex = 0 : cboSch.SelectedIndex = 0
            dtpOnce.Value = DateAdd(DateInterval.Day, 1, Now)
            cboDType.SelectedIndex = 0 : txtDaily.Text = "1" : cboWkly.SelectedIndex = 0 : cboMthly.SelectedIndex = 0 : cboWOM.SelectedIndex = 0 : cboDOM.SelectedIndex = 0 : rdoDay.Checked = True
            roMeth.SelectedIndex = 0 : roTim.Text = "3"
            bdType.SelectedIndex = 0 : pmType.SelectedIndex = 0 : scMove.SelectedIndex = 0
            rnPri.SelectedIndex = 1
            sePri.SelectedIndex = 1 : seFmt.SelectedIndex = 0 : piTO.Text = "4000" : txtFWav.Text = sAPath & "\tskfail.wav" : txtCWav.Text = sAPath & "\tskcplt.wav" : cboPri.SelectedIndex = 0

            btnNotes.SetImage(imgTsk.Images(12))
            bdFile.SetImage(imgTsk.Images(0), imgTsk.Images(0), imgTsk.Images(1), imgTsk.Images(2), imgTsk.Images(0))
            bdFldr.SetImage(imgTsk.Images(3), imgTsk.Images(3), imgTsk.Images(4), imgTsk.Images(5), imgTsk.Images(3))
            bdDel.SetImage(imgTsk.Images(6), imgTsk.Images(6), imgTsk.Images(7), imgTsk.Images(8), imgTsk.Images(6))
            sePrv.SetImage(imgTsk.Images(9), imgTsk.Images(9), imgTsk.Images(10), imgTsk.Images(11), imgTsk.Images(9))
            seAdd.SetImage(imgTsk.Images(0), imgTsk.Images(0), imgTsk.Images(1), imgTsk.Images(2), imgTsk.Images(0))
            seDel.SetImage(imgTsk.Images(6), imgTsk.Images(6), imgTsk.Images(7), imgTsk.Images(8), imgTsk.Images(6))

            ' Restoring after the defaults lets saved values override them, and an edited task
            ' takes priority over a clone source.
            If Not sCurTsk Is Nothing Then
                clsS.Restore("Tsk(" & sCurTsk & ")", Me)
                Me.Text = "Task Properties"
            ElseIf Not sClone Is Nothing Then
                clsS.Restore("Tsk(" & sClone & ")", Me)
                ' A clone keeps every setting but the name, so the copy must be named anew.
                txtName.Text = ""
            End If

            ' Runs after the restore so the test sees the saved type and authentication choice;
            ' the password is decrypted from the stored options.
            If bdType.Text.StartsWith("FTP") And bdAuth.Checked Then
                Dim clsD As New clsDB, clsC As New clsCryp, htSet As Hashtable = clsD.DeSer("Options", "Objs")
                bdAddr.Text = htSet("txtFTP.Text") : bdUser.Text = htSet("txtFUser.Text") : bdPass.Text = clsC.Decrypt(htSet("txtFPass.Text")) : htSet = Nothing
                clsD.Dispose() : clsC.Dispose()
            End If

            Me.ActiveControl = txtName

        Catch ex As Exception
            ' On any load error the trace is logged, the message shown and the form closed; the
            ' cleanup below still runs.
            clsM.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation) : Me.Close()
        End Try

        'Clean
        bRest = False : clsS.Dispose() : clsM.Dispose()

    End Sub

End Class
