#Region "Imports"
Imports System
Imports System.IO
Imports System.Math
Imports System.Drawing
Imports System.Threading
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

#End Region

Partial Public Class frmTask
	Inherits System.Windows.Forms.Form

#Region "Variables"

#Region "Fields"

	''' <summary>
	''' Property for the current task value.
	''' </summary>
	Public Property CurTask() As String
		Get
			Return sCurTsk
		End Get
		Set(ByVal value As String)
			sCurTsk = value
		End Set
	End Property

	''' <summary>
	''' Control property for the clone mode.
	''' </summary>
	Public Property Clone() As String
		Get
			Return sClone
		End Get
		Set(ByVal value As String)
			sClone = value
		End Set
	End Property

#End Region


#End Region


#Region "TaskAction"


#Region "Action Selection"

	''' <summary>
	''' Shows/Hides the project notes.
	''' </summary>
	Private Sub btnNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles btnNotes.Click		' Pops up note-taking panel.
		Dim i, n As Integer
		' The panel opens to 275 by 125 pixels. Ratio is 275 / 125 = 2.2, so every step keeps that
		' shape; for example, a width of 110 gives a height of 50.
		Dim Wid As Integer = 275											' Define Width here.
		Dim Hgt As Integer = 125											' Define Height here.
		Dim Ratio As Double = Wid / Hgt	 									' Get new/old Ratio.

		If pnlNotes.Visible = False Then
			pnlNotes.Visible = True											' Show The Panel
			For n = 0 To Wid											' Animate,
				' The right edge stays at Wid + 6 = 281 while the width grows, so the panel opens
				' leftward from that edge.
				pnlNotes.Left = Wid + 6 - n									' Adjust Left.
				pnlNotes.Width = n												' Adjust Width.
				pnlNotes.Height = CInt(n / Ratio)								' Adjust Height.
				' Messages are pumped only on every fifth step (0, 5, 10 and so on), so the
				' 276-step loop repaints without doing it for every pixel.
				If Int(n / 5) = n / 5 Then Application.DoEvents()				' Don't Freeze.
			Next                                           ' Until Done
			txtNotes.Focus()												' Focus On Edit Box
			txtNotes.SelectionStart = txtNotes.TextLength						' Put Cursor In Proper Place
			' While the notes are open, Escape toggles the notes instead of closing the dialog.
			' DialogResult None stops btnNotes from closing the form.
			Me.CancelButton = btnNotes								' Chnge Esacp Assignment
			Me.CancelButton.DialogResult = DialogResult.None				' Change DialogResult
		Else
			For i = Wid To 0 Step -1									' Animate,
				pnlNotes.Left = Wid + 6 - i									' Adjust Left.
				pnlNotes.Width = i												' Adjust Width.
				pnlNotes.Height = CInt(i / Ratio)								' Adjust Height.
				If Int(i / 5) = i / 5 Then Application.DoEvents()				' Don't Freeze.
			Next				                                		' Until Done.
			pnlNotes.Visible = False											' Hide Panel
			' Escape is handed back to btnCancel with its Cancel result, so the dialog closes on
			' Escape again only once the notes are hidden.
			Me.CancelButton = btnCancel								' Change Escape Assignment
			Me.CancelButton.DialogResult = DialogResult.Cancel				' Change DialogResult
		End If
	End Sub

	''' <summary>Close the project notes.</summary>
	Private Sub btnNOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNOK.Click
		' btnNotes_Click toggles on pnlNotes.Visible, so this hides the notes only while the panel
		' is shown.
		btnNotes_Click(sender, e)					 					' Hide Notes.
	End Sub

	''' <summary>
	''' Switches to the appropriate selected index based on the
	''' event selection. ie. clicking Backup/Download... will
	''' switch to that panel where it can be modified accordingly.
	''' </summary>
	Private Sub cboAct_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles cboAct.SelectedIndexChanged
		Dim bCntl As Boolean
		' Item texts are matched literally here and in the checks below. Renaming an entry in
		' cboAct means changing every comparison in this form with it.
		If cboAct.Text = "Run Executable/Open File" Then							' Change Check text
			chkCplt.Text = "Notify me when this File has run."
			chkFail.Text = "Notify me if this File fails to run."
		ElseIf cboAct.Text = "Ping an IP" Then
			chkCplt.Text = "Notify me when this Ping is successful."
			chkFail.Text = "Notify me if this Ping fails or times out."
		ElseIf cboAct.Text = "Reminder Notification" Then
			chkCplt.Text = "Send the reminder using the following methods."
			chkFail.Text = "Notify me if this Task encounters errors."
		Else
			chkCplt.Text = "Notify me when this Task completes successfully."
			chkFail.Text = "Notify me if this Task encounters errors."
		End If

		If cboAct.Text = "Run Executable/Open File" Then						' Disable/Enable relevant controls.
			chkHide.Enabled = True
		Else
			' The box is unchecked before it is disabled, so a hide setting is not kept for
			' actions that do not use it.
			chkHide.Checked = False
			chkHide.Enabled = False
		End If
		If cboAct.Text = "Reminder Notification" Then
			' Setting Checked to False raises chkFail_CheckedChanged, which clears and disables
			' the failure email, popup and sound options.
			chkFail.Checked = False
			chkFail.Enabled = False
		Else
			chkFail.Enabled = True
		End If

		If cboAct.Text = "Send an Email" Then
			' A False result resets the selection to item 0, which runs this handler again for
			' that item. The rest of this call then reads the new text, so the panel shown matches
			' item 0.
			bCntl = EmailCheck()
			If bCntl = False Then cboAct.SelectedIndex = 0
		End If

		' This keeps the rectangle behind the action panels, so it frames them without covering
		' them.
		rctRect.SendToBack()													' Initialising the rectangle to back

		' Every panel on tabOpt is hidden first, so exactly one action panel is visible
		' afterwards.
		For Each ctl As Control In tabOpt.Controls								' Hide the current panel
			If TypeOf ctl Is Panel Then
				ctl.Visible = False
			End If
		Next

		If cboAct.Text = "Run Executable/Open File" Then
			pnlRO.Visible = True													 ' If Run Executable...
		ElseIf cboAct.Text = "Backup/Download/Delete" Then
			pnlBD.Visible = True													' If Backup/Download...
		ElseIf cboAct.Text = "Monitor Processes/Services" Then
			pnlPM.Visible = True													' If Process Monitor
		ElseIf cboAct.Text = "Perform System Cleanup" Then
			pnlSC.Visible = True													' If System Cleanup...
		ElseIf cboAct.Text = "Reminder Notification" Then
			pnlRN.Visible = True													' If Reminder notification...
		ElseIf cboAct.Text = "Send an Email" Then
			pnlSE.Visible = True													' If Email...
		ElseIf cboAct.Text = "Ping an IP" Then
			pnlPI.Visible = True													' If Ping...
		Else
			pnlDflt.Visible = True													' If other...
		End If
	End Sub

#End Region


#Region "Scheduler"

	''' <summary>Change the type of scheduling to use.</summary>
	Private Sub cboSch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles cboSch.SelectedIndexChanged
		' EnableTime also handles this event and also sets dtpTime.Enabled. Any change to when the
		' time picker is enabled has to be kept consistent in both handlers.
		If cboSch.Text = "On Demand" Or cboSch.Text = "One-Time" Or cboSch.Text = "ScreenSaver" Then		' Disable/enable relevant frames.
			grpDaily.Enabled = False
			grpWkly.Enabled = False
			grpMthly.Enabled = False
			dtpTime.Enabled = False
		Else
			grpDaily.Enabled = True
			grpWkly.Enabled = True
			grpMthly.Enabled = True
			dtpTime.Enabled = True
		End If
		If cboSch.Text = "One-Time" Then									' Here we're just hiding/showing various controls,
			dtpTime.Visible = False
			dtpOnce.Visible = True
			dtpOnce.Enabled = True
		Else
			dtpTime.Visible = True
			dtpOnce.Visible = False
			dtpOnce.Enabled = False
		End If
		If cboSch.Text = "ScreenSaver" Then
			lblSS.Enabled = True
			lblSS.Visible = True
			txtSS.Enabled = True
			txtSS.Visible = True
		Else
			lblSS.Enabled = False
			lblSS.Visible = False
			txtSS.Enabled = False
			txtSS.Visible = False
		End If
		' For the other schedule types the groups keep their last visibility. They were already
		' disabled by the first check.
		If cboSch.Text = "Daily" Then
			grpDaily.Visible = True
			grpWkly.Visible = False
			grpMthly.Visible = False
		ElseIf cboSch.Text = "Weekly" Then
			grpWkly.Visible = True
			grpDaily.Visible = False
			grpMthly.Visible = False
		ElseIf cboSch.Text = "Monthly" Then
			grpMthly.Visible = True
			grpDaily.Visible = False
			grpWkly.Visible = False
		End If
	End Sub

	''' <summary>
	''' Triggers the enable/disable behaviour of the time option
	''' box on/off in certain cases.
	''' </summary>
	Private Sub EnableTime(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles cboSch.SelectedIndexChanged, cboDType.SelectedIndexChanged
		' And binds tighter than Or, so this reads as (Daily with a Minute(s) or Hour(s) interval)
		' or On Demand.
		If cboSch.Text = "Daily" And (cboDType.Text = "Minute(s)" Or cboDType.Text = "Hour(s)") Or _
		cboSch.Text = "On Demand" Then										' Disable Time picker if redundant.
			dtpTime.Enabled = False
			chkDHour.Enabled = True
		Else
			dtpTime.Enabled = True
			' Clearing the check raises chkDHour_CheckedChanged, which disables the hour range
			' pickers.
			chkDHour.Checked = False
			chkDHour.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum time value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkDHour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkDHour.CheckedChanged		' Enable/Disable control.
		If chkDHour.Checked Then
			dtpDHFrm.Enabled = True
			dtpDHTo.Enabled = True
		Else
			dtpDHFrm.Enabled = False
			dtpDHTo.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum day value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkDDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkDDay.CheckedChanged		' Enable/Disable control.
		If chkDDay.Checked Then
			nudDDFrm.Enabled = True			' Enable/Disable.
			nudDDTo.Enabled = True
		Else
			nudDDFrm.Enabled = False		' Enable/Disable.
			nudDDTo.Enabled = False
		End If
	End Sub

	''' <summary>Sets the minimum value for the control.
	''' <example>If the value of nudDDFrm is higher than that of nudDDTo,
	''' then nudDDTo will <b>always</b> be forced at the minimum value of
	''' nudDDFrm and will automatically adjust if this value is modified.</example>
	''' </summary>
	Private Sub nudDDFrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles nudDDFrm.ValueChanged		' Force To low value.
		' NumericUpDown raises its Value to a new Minimum that exceeds it. With From at 5 and To
		' at 3, To becomes 5. Lowering From afterwards does not lower To.
		nudDDTo.Minimum = nudDDFrm.Value	' Set Lowest value
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum month value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkDMth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkDMth.CheckedChanged		' Enable/Disable control.
		If chkDMth.Checked Then
			nudDMFrm.Enabled = True			' Enable/Disable.
			nudDMTo.Enabled = True
		Else
			nudDMFrm.Enabled = False		' Enable/Disable.
			nudDMTo.Enabled = False
		End If
	End Sub

	''' <summary>Sets the minimum value for the control.
	''' <example>If the value of nudDMFrm is higher than that of nudDMTo,
	''' then nudDMTo will <b>always</b> be forced at the minimum value of
	''' nudDMFrm and will automatically adjust if this value is modified.</example>
	''' </summary>
	Private Sub nudDMFrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles nudDMFrm.ValueChanged		' Force To low value.
		' This follows the same rule as the day range: with From at 4 and To at 2, To becomes 4.
		nudDMTo.Minimum = nudDMFrm.Value	' Set Lowest value
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum week day value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkWDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkWDay.CheckedChanged		' Enable/Disable control.
		If chkWDay.Checked Then
			nudWDFrm.Enabled = True			' Enable/Disable.
			nudWDTo.Enabled = True
		Else
			nudWDFrm.Enabled = False		' Enable/Disable.
			nudWDTo.Enabled = False
		End If
	End Sub

	''' <summary>Sets the minimum value for the control.
	''' <example>If the value of nudWDFrm is higher than that of nudWDTo,
	''' then nudWDTo will <b>always</b> be forced at the minimum value of
	''' nudWDFrm and will automatically adjust if this value is modified.</example>
	''' </summary>
	Private Sub nudWDFrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles nudWDFrm.ValueChanged		' Force To low value.
		' This follows the same rule as the day range: raising From above To drags To up to match
		' it.
		nudWDTo.Minimum = nudWDFrm.Value	' Set Lowest value
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum week month value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkWMth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkWMth.CheckedChanged		' Enable/Disable control.
		If chkWMth.Checked Then
			nudWMFrm.Enabled = True			' Enable/Disable.
			nudWMTo.Enabled = True
		Else
			nudWMFrm.Enabled = False		' Enable/Disable.
			nudWMTo.Enabled = False
		End If
	End Sub

	''' <summary>Sets the minimum value for the control.
	''' <example>If the value of nudWMFrm is higher than that of nudWMTo,
	''' then nudWMTo will <b>always</b> be forced at the minimum value of
	''' nudWMFrm and will automatically adjust if this value is modified.</example>
	''' </summary>
	Private Sub nudWMFrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles nudWMFrm.ValueChanged		' Force To low value.
		' This follows the same rule as the day range: raising From above To drags To up to match
		' it.
		nudWMTo.Minimum = nudWMFrm.Value	' Set Lowest value
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, the minimum month value will be disabled and vice versa.</example>
	''' </summary>
	Private Sub chkMMth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkMMth.CheckedChanged		' Enable/Disable control.
		If chkMMth.Checked Then
			nudMMFrm.Enabled = True			' Enable/Disable.
			nudMMTo.Enabled = True
		Else
			nudMMFrm.Enabled = False		' Enable/Disable.
			nudMMTo.Enabled = False
		End If
	End Sub

	''' <summary>Sets the minimum value for the control.
	''' <example>If the value of nudMMFrm is higher than that of nudMMTo,
	''' then nudMMTo will <b>always</b> be forced at the minimum value of
	''' nudMMFrm and will automatically adjust if this value is modified.</example>
	''' </summary>
	Private Sub nudMMFrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles nudMMFrm.ValueChanged		' Force To low value.
		' This follows the same rule as the day range: raising From above To drags To up to match
		' it.
		nudMMTo.Minimum = nudMMFrm.Value	' Set Lowest value
	End Sub

	''' <summary>
	''' Sets Checked States.
	''' <example>If this box is clicked, then the <see cref="rdoDay">Day</see>
	''' radio button will be engaged.</example>
	''' </summary>
	Private Sub cboMthly_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles cboMthly.GotFocus
		' Focusing the day combo selects its radio button, so the value being edited is the one
		' that is used.
		rdoDay.Checked = True							' Set Radiobutton as active.
	End Sub

	''' <summary>
	''' Sets Checked States.
	''' <example>If this box is clicked, then the <see cref="rdoWeek">Week</see>
	''' radio button will be engaged.</example>
	''' </summary>
	Private Sub cboWOM_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles cboDOM.GotFocus, cboWOM.GotFocus
		' Both week combos belong to the week option, so focusing either one selects it.
		rdoWeek.Checked = True							' Set Radiobutton as active.
	End Sub

	''' <summary>
	''' Adjusts possible selections.
	''' <example>If we select <c>Day</c> (as opposed to <c>Weekday</c>),
	''' then :<br /> Monthly::
	''' Week of Month is automatically set to <c>Last</c> to designate the
	''' actual last Day of the Month. This won't work with the <c>Monday...</c>
	''' combinations.</example>
	''' </summary>
	Private Sub LastDay(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles cboDOM.SelectedIndexChanged, cboWOM.SelectedIndexChanged
		' If this changes cboWOM's selection, its event runs this method once more. The second
		' assignment changes nothing, so the chain ends there.
		If cboDOM.Text = "Day" Then cboWOM.Text = "Last" ' If Monthly and End Of Month change to Last Day of month
	End Sub

	''' <summary>
	''' Draws a <see cref="Control">Control's</see> perimeters.
	''' <example><see cref="rctRect"><c>rctRect</c></see>.</example>
	''' </summary>
	Private Sub RectPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
	Handles rctRect.Paint
		' sender is read late-bound, so this works only for a control that has ClientRectangle.
		' Here it is wired to rctRect only.
		ControlPaint.DrawBorder3D(e.Graphics, CType(sender.ClientRectangle, Rectangle), Border3DStyle.Etched)
	End Sub

#End Region


#Region "Notifications"

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is unchecked, sub-controls will be forced
	''' to an unchecked state and also be disabled.</example>
	''' </summary>
	Private Sub chkCplt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkCplt.CheckedChanged
		' Unchecking the sub-options below raises their own handlers, which disable the email box,
		' the sound file controls and the reminder fields.
		If chkCplt.Checked Then							' If Task's Completed Successfully is checked
			chkCEml.Enabled = True							' Enable Options
			chkCPop.Enabled = True
			chkCWav.Enabled = True
		Else
			chkCEml.Checked = False							' Disable Options
			chkCEml.Enabled = False
			chkCPop.Checked = False
			chkCPop.Enabled = False
			chkCWav.Checked = False
			chkCWav.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, a settings check is
	''' performed before we proceed with the operation. If no
	''' valid settings are found, then the check is again unchecked.</example>
	''' </summary>
	Private Sub chkCEml_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkCEml.CheckedChanged
		Dim bCntl As Boolean										' Control Var

		If chkCEml.Checked Then								' If checked
			txtCEml.Enabled = True							' Enable Email Address box
			bCntl = EmailCheck()							' Check If Email Properties have been set.
			' Unchecking here runs this handler again with Checked False, which disables txtCEml.
			' The reminder check below then sees the final, unchecked state.
			If bCntl = False Then chkCEml.Checked = False	' If Not properly Set, Uncheck and exit.
		Else
			txtCEml.Enabled = False							' Disable Email Address if not checked
		End If
		' For reminders, the completion options also act as the delivery methods, so the
		' reminder's email fields follow this box.
		If cboAct.Text = "Reminder Notification" Then
			If chkCEml.Checked Then							' If checked
				rnEml.Enabled = True
				rnLEml.Enabled = True
				rnPri.Enabled = True
				rnLPri.Enabled = True
			Else
				rnEml.Enabled = False
				rnLEml.Enabled = False
				rnPri.Enabled = False
				rnLPri.Enabled = False
			End If
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' </summary>
	Private Sub chkCPop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkCPop.CheckedChanged
		If cboAct.Text = "Reminder Notification" Then
			If chkCPop.Checked Then							' If checked
				rnPop.Enabled = True
				rnLPop.Enabled = True
			Else
				rnPop.Enabled = False
				rnLPop.Enabled = False
			End If
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, then the <see cref="txtCWav">WAV File</see>
	''' text box and <see cref="btnCWav">Browse</see> button will be enabled.</example>
	''' </summary>
	Private Sub chkCWav_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkCWav.CheckedChanged
		If chkCWav.Checked Then							' If checked
			txtCWav.Enabled = True							' Enable Wav file entry
			btnCWav.Enabled = True							' Enable Browse button
		Else
			txtCWav.Enabled = False						' Disable Wav file entry and button if not checked
			btnCWav.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is unchecked, sub-controls will be forced
	''' to an unchecked state and also be disabled.</example>
	''' </summary>
	Private Sub chkFail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkFail.CheckedChanged
		If chkFail.Checked Then							' If Task Failed is checked
			chkFEml.Enabled = True							' Enable Options
			chkFPop.Enabled = True
			chkFWav.Enabled = True
		Else
			chkFEml.Checked = False							' Disable Options
			chkFEml.Enabled = False
			chkFPop.Checked = False
			chkFPop.Enabled = False
			chkFWav.Checked = False
			chkFWav.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, a settings check is
	''' performed before we proceed with the operation. If no
	''' valid settings are found, then the check is again unchecked.</example>
	''' </summary>
	Private Sub chkFEml_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkFEml.CheckedChanged
		Dim bCntl As Boolean										' Control Var

		If chkFEml.Checked Then								' If checked
			txtFEml.Enabled = True							' Enable Email Address Box
			bCntl = EmailCheck()							' Check If Email Properties have been set.
			' Unchecking runs this handler again, which disables txtFEml.
			If bCntl = False Then chkFEml.Checked = False	' If Not properly Set, Uncheck and exit.
		Else
			txtFEml.Enabled = False							' Disable Email Address if not checked
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, then the <see cref="txtFWav">WAV File</see>
	''' text box and <see cref="btnFWav">Browse</see> button will be enabled.</example>
	''' </summary>
	Private Sub chkFWav_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkFWav.CheckedChanged
		If chkFWav.Checked Then							' If checked
			txtFWav.Enabled = True							' Enable Wav file entry
			btnFWav.Enabled = True							' Enable Browse button
		Else
			txtFWav.Enabled = False							' Disable Wav file entry and button if not checked
			btnFWav.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>If this box is checked, a settings check is
	''' performed before we proceed with the operation. If no
	''' valid settings are found, then the check is again unchecked.</example>
	''' </summary>
	Private Sub chkOver_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles chkOver.CheckedChanged
		Dim bCntl As Boolean										' Control Var

		If chkOver.Checked Then								' If checked
			nudOver.Enabled = True							' Enable Time frame
			txtOEml.Enabled = True							' Enable email box
			bCntl = EmailCheck()							' Check If Email Properties have been set.
			' Unchecking runs this handler again, which disables nudOver and txtOEml.
			If bCntl = False Then chkOver.Checked = False	' If Not properly Set, Uncheck and exit.
		Else
			nudOver.Enabled = False							' Disable both if not checked
			txtOEml.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Uses Browse Dialogs to navigate to a file
	''' and then enters the file's path to the appropriate control.
	''' </summary>
	Private Sub BrowseWav(ByVal sender As Object, ByVal e As System.EventArgs) _
	Handles btnCWav.Click, btnFWav.Click						' Browse for Wav File
		Dim f, sQ As String									' Function defs.
		Dim Misc As New clsMisc

		If sender Is btnFWav Then
			sQ = "Wav Files (*.wav)|*.wav"								' Narrow files search result.
			f = Misc.FileBrowse("Select the wav file to play...", sQ)		' Get File Path.
			' An empty path means no file was chosen, so the existing text is kept.
			If f <> "" Then txtFWav.Text = f								' Put in Text Box if valid.
		ElseIf sender Is btnCWav Then
			sQ = "Wav Files (*.wav)|*.wav"								' Narrow files search result.
			f = Misc.FileBrowse("Select the wav file to play...", sQ)		' Get File Path.
			If f <> "" Then txtCWav.Text = f								' Put in Text Box if valid.
		End If
		Misc.Dispose()												' Release resources.
	End Sub

	''' <summary>
	''' Checks if the email settings have been
	''' correctly entered, if not the user is
	''' warned and <c>False</c> is returned.
	''' </summary>
	''' <returns>True if the email settings are set.</returns>
	Private Function EmailCheck() As Boolean					' Checks if Email options have been set.
		Dim DB As New clsDB
		Dim Misc As New clsMisc
		Dim ht As Hashtable

		Try
			' The email settings come back as a Hashtable keyed by control name, such as
			' txtSMTP.Text for the SMTP server.
			ht = DB.DeSer("Options", "Objs")						' Get Email hashtable
			If ht Is Nothing Then									' Check if set.
				If MsgBox("Email features will not work until you setup " & _
				"the Email parameters in the Options menu." & vbLf & vbLf & _
				"Would you like to setup the Email options now?", _
				MsgBoxStyle.YesNo + MsgBoxStyle.Question, _
				Title:=Nothing) = MsgBoxResult.Yes Then						' We ask the user is they want to do something about it.
					MenuOpt("eml")											' Jumping to email Options via MenuOpt.
				End If
				' False is returned even when the user opens the options menu, so the caller still
				' resets its check box or selection.
				Return False												' Exit Returning false.
			ElseIf Trim(ht.Item("txtSMTP.Text")) = "" Then			' Check if SMTP Address is empty.
				If MsgBox("Email features will not work until you setup " & _
				"the Email parameters in the Options menu." & vbLf & vbLf & _
				"Would you like to setup the Email options now?", _
				MsgBoxStyle.YesNo + MsgBoxStyle.Question, _
				Title:=Nothing) = MsgBoxResult.Yes Then						' We ask the user is they want to do something about it.
					MenuOpt("eml")											' Jumping to email Options via MenuOpt.
				End If
				Return False												' Exit Returning false.
			End If

			Return True													' Else Return True
		Catch ex As Exception											' Catch errs
			Misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & _
			ex.StackTrace)											' Log the error in ErrTrace.log
			MsgBox(ex.Message, MsgBoxStyle.Exclamation)				' Display error message
		Finally														' Every path, the Returns too,
			DB.Dispose()												' releases resources.
			Misc.Dispose()
		End Try

		' Execution reaches this point only after a caught exception, since every other path
		' returns earlier. The function then ends without a Return and yields False, the default
		' for Boolean.
		ht = Nothing												' Unset Hashtable.
	End Function

#End Region


#Region "Run or Open"

	''' <summary>
	''' Sets appropriate Checked properties.
	''' </summary>
	Private Sub roMeth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles roMeth.SelectedIndexChanged
		If roMeth.Text = "Run Executable" Then			' Enable/Disable relevant options according to streams.
			roWeb.Enabled = True
			roArg.Enabled = True
			roArgL.Enabled = True
			roOpt.Enabled = True
			' Waiting is switched on when the method is Run Executable and off for the other
			' method.
			chkWait.Checked = True
		Else
			roWeb.Checked = False
			roWeb.Enabled = False
			roArg.Enabled = False
			roArgL.Enabled = False
			roOpt.Enabled = False
			chkWait.Checked = False
		End If
		' Setting roWeb.Checked to the value it already has raises no event. The handler is
		' therefore called directly to set roArg, roBrws and the timeout controls for the new
		' method.
		roWeb_CheckedChanged(sender, e)					' Force invoke.
	End Sub

	''' <summary>
	''' Sets appropriate Checked properties.
	''' </summary>
	Private Sub roWeb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles roWeb.CheckedChanged
		If roWeb.Checked = True Then						' Enable/Disable relevant options according to streams.
			roArg.Enabled = False
			roBrws.Enabled = False
			roTim.Enabled = True
			roLTim1.Enabled = True
			roLTim2.Enabled = True
		Else
			' Outside Run Executable, only roTim is changed here. The other controls keep the
			' state that roMeth_SelectedIndexChanged gave them.
			If roMeth.Text = "Run Executable" Then
				roArg.Enabled = True
				roBrws.Enabled = True
				roLTim1.Enabled = False
				roLTim2.Enabled = False
			End If
			roTim.Enabled = False
		End If
	End Sub

	''' <summary>
	''' Uses Browse Dialogs to navigate to a file.
	''' </summary>
	Private Sub roBrws_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles roBrws.Click
		Dim f, sQ As String									' Function defs.
		Dim Misc As New clsMisc

		Try
			If roMeth.Text = "Run Executable" Then					' Narrow files search result.
				sQ = "Executables (*.exe, *.bat, *.vbs, *.com, *.pif)|*.exe;*.bat;*.vbs;*.com;*.pif"
				f = Misc.FileBrowse("Please select a file...", sQ)		' Get File Path.
				' Exit Try skips the assignment, so an empty selection leaves roFile unchanged.
				If f = "" Then Exit Try										' Leave if no file/invalid one is selected.
				roFile.Text = f									' Put in Text Box if valid.
			Else
				sQ = "All Files (*.*)|*.*"								' Narrow files search result.
				f = Misc.FileBrowse("Please select a file...", sQ)		' Get File Path.
				If f <> "" Then roFile.Text = f							' Put in Text Box if valid.
			End If
		Catch ex As Exception											' Catch errs
			Misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & _
			ex.StackTrace)											' Log the error in ErrTrace.log
			MsgBox(ex.Message, MsgBoxStyle.Exclamation)				' Display error message
		End Try
		Misc.Dispose()												' Release resources.
	End Sub

	''' <summary>
	''' Checks if the task operation has been
	''' correctly set, if not an error is
	''' shown exiting with <c>False</c> as a result.
	''' </summary>
	Private Function ROCheck() As Boolean					    ' Checks if user entered Executable file
		If Trim(roFile.Text) = "" Then				            ' Check if anything was entered.
			MsgBox("Please enter a File.", MsgBoxStyle.Exclamation)
			' The tab is switched first because a control on a hidden tab page cannot take focus.
			tabMain.SelectedIndex = 1     							' Focus on the tab.
			roFile.Focus()											' Focus on the Executable text box.
			Return False											' Exit if not.
		End If

		If roWeb.Enabled = True And roWeb.Checked = True Then		' Moving to file validity now.
			If Not Mid(Trim(roFile.Text), 1, 7) = "http://" And Not Mid(Trim(roFile.Text), 1, 8) = "https://" Then	' We confirm it is not a web address if it has been labeled so.
				roFile.Text = "http://" & roFile.Text				' Else we help the user out by appending "http://" to the address.
			End If
			' IsNumeric also accepts negative and decimal text, so only blank or non-numeric
			' entries are refused here.
			If Trim(roTim.Text) = "" Or Not IsNumeric(roTim.Text) Then	' We check for a valid time duration.
				MsgBox("Please enter timeout value.", MsgBoxStyle.Exclamation)
				tabMain.SelectedIndex = 1     							' Focus on the tab.
				roTim.Focus()											' Focus on the timeout text box.
				Return False											' Exit if not.
			End If
		ElseIf roWeb.Enabled = True And roWeb.Checked = False And Not File.Exists(roFile.Text) Then
			MsgBox("The file you selected does not exist.", MsgBoxStyle.Exclamation)
			tabMain.SelectedIndex = 1     							' Focus on the tab.
			roFile.Focus()											' Focus on the Executable text box.
			Return False											' Exit if not.
		End If

		Return True
	End Function

#End Region


#Region "Backup/Download/Delete"

	''' <summary>
	''' Sets appropriate Checked properties.
	''' <example>Where it is deemed necessary the
	''' relevant controls are hidden/disabled/shown/enabled
	''' to facilitate easier reading and navigation.</example>
	''' </summary>
	Private Sub bdType_SelectedIndexChanged(ByVal sender As System.Object, _
	ByVal e As System.EventArgs) Handles bdType.SelectedIndexChanged		' Formats the type of information required.
		' While bRest is True, the lists and credentials are left alone. Only sLstTyp and the
		' control states below are updated.
		If bRest = False Then									' Don't Clear if loading.
			' The empty Then branch keeps the source list when both types share a list kind: any
			' backup to any backup, Local Delete to or from a backup, and FTP Download to or from
			' FTP Delete. Every other change clears bdSrc and bdDest.
			If (bdType.Text.EndsWith("Backup") And sLstTyp.EndsWith("Backup")) Or _
			((bdType.Text = "Local Delete" And sLstTyp.EndsWith("Backup")) Or _
			(sLstTyp = "Local Delete" And bdType.Text.EndsWith("Backup"))) Or _
			((bdType.Text = "FTP Download" And sLstTyp = "FTP Delete") Or _
			(sLstTyp = "FTP Download" And bdType.Text = "FTP Delete")) Then
			Else												' Else clear the list.
				bdSrc.Items.Clear()									' Clear List.
				bdDest.Text = ""									' Clear Address
			End If

			' Credentials are cleared only when moving between the Local, FTP and Web families.
			' Changes within one family keep them.
			If (bdType.Text.StartsWith("FTP") Or bdType.Text.StartsWith("Web")) And sLstTyp.StartsWith("Local") Or _
			bdType.Text.StartsWith("Local") And (sLstTyp.StartsWith("FTP") Or sLstTyp.StartsWith("Web")) Or _
			bdType.Text.StartsWith("FTP") And sLstTyp.StartsWith("Web") Or _
			bdType.Text.StartsWith("Web") And sLstTyp.StartsWith("FTP") Then
				bdAuth.Checked = False							' Clear authentication properties
				bdAddr.Text = ""
				bdUser.Text = ""
				bdPass.Text = ""
				bdPasv.Checked = False
			End If
		End If

		' sLstTyp must be updated after both comparisons above, because they read it as the
		' previous type.
		sLstTyp = bdType.Text									' Assign Current Type.

		If bdType.Text.StartsWith("FTP") Then					' If FTP Download...
			bdAuth.Text = "Use Default FTP Authentication"			' Set default text
			bdLAddr.Text = "FTP Address:"							' Set default label
			bdAuth.Enabled = True
			bdLAddr.Enabled = True
			bdAddr.Enabled = True
			bdLUser.Enabled = True
			bdUser.Enabled = True
			bdLPass.Enabled = True
			bdPass.Enabled = True
			bdPasv.Enabled = True
		Else
			If bdType.Text.StartsWith("Web") Then
				bdAuth.Text = "Use Web Authentication"				' Set default text
				bdLAddr.Text = ""										' Set default label
				bdAuth.Enabled = True
			Else
				bdAuth.Text = "Use Default FTP Authentication"		' Set default text
				bdLAddr.Text = "FTP Address:"							' Set default label
				bdAuth.Enabled = False
			End If
			bdLAddr.Enabled = False
			bdAddr.Enabled = False
			bdLUser.Enabled = False
			bdUser.Enabled = False
			bdLPass.Enabled = False
			bdPass.Enabled = False
			bdPasv.Enabled = False
		End If
		' Changing bdAuth's text or Enabled state raises no CheckedChanged, so the handler is
		' called directly to bring the dependent fields in line.
		bdAuth_CheckedChanged(sender, e)						' Check if authentication box has to be reset.

		If bdType.Text = "Web Download" Then
			bdFldr.Enabled = False									' Disable this one
			' The box is unchecked before it is disabled, so a filter is not kept for web
			' downloads.
			bdFltr.Checked = False
			bdFltr.Enabled = False
		Else
			bdFldr.Enabled = True									' else enable
			bdFltr.Enabled = True
		End If

		If bdType.Text = "FTP Backup" Then
			bdDest.AutoCompleteMode = AutoCompleteMode.None			' No need to suggest to this one...
		Else
			bdDest.AutoCompleteMode = AutoCompleteMode.Suggest		' Enable for others.
		End If

		If bdType.Text.EndsWith("Backup") Then					' If Backup...
			bdSrc.Columns(0).Text = "Source Files/Folders"			' Change header.
			bdFltr.Text = "Apply a filter to the backup..."			' Set default text.
			bdZip.Text = "Compress backup files into a zip file."
			bdArc.Text = "Archive the previous             version(s)" & _
				" of backed up files."									' Set default text.
			bdLDest.Enabled = True
			bdDest.Enabled = True
			bdBrws.Enabled = True

			If bdType.Text = "Local Backup" Then					' If Local Backup...
				bdClr.Text = "Delete obsolete backup files."			' Set default text.
				bdArc.Enabled = True
			ElseIf bdType.Text = "FTP Backup" Then					' If FTP Backup...
				bdClr.Text = "Empty destination folder before" & _
				" uploading files."										' Set default text.
				' The box is cleared before it is disabled, so an archive setting does not carry
				' over to FTP Backup.
				bdArc.Checked = False
				bdArc.Enabled = False
			End If
			bdZip.Enabled = True
		ElseIf bdType.Text.EndsWith("Delete") Then				' If Delete...
			bdSrc.Columns(0).Text = "Target Files/Folders"			' Change header.
			bdClr.Text = "Delete folders (if empty) after" & _
			" clearing files."										' Set default text.
			bdFltr.Text = "Apply a filter to the delete..."			' Set default text
			bdLDest.Enabled = False
			bdDest.Enabled = False
			bdBrws.Enabled = False
			bdArc.Checked = False
			bdArc.Enabled = False
			bdZip.Checked = False
			bdZip.Enabled = False
		ElseIf bdType.Text.EndsWith("Download") Then			' If Download...
			bdSrc.Columns(0).Text = "Remote Files/Folders"			' Change header.
			bdClr.Text = "Empty destination folder before" & _
			" downloading files."									' Set default text.
			bdFltr.Text = "Apply a filter to the download..."		' Set default text.
			bdZip.Text = "Compress downloaded files into a zip file."
			bdArc.Text = "Archive the previous             version(s)" & _
				" of downloaded files."									' Set default text.
			bdLDest.Enabled = True
			bdDest.Enabled = True
			bdBrws.Enabled = True
			bdArc.Enabled = True
			bdZip.Enabled = True
		End If
	End Sub

#End Region

#End Region


End Class
