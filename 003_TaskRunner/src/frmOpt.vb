''' <summary>
''' An options dialog whose constructor fills three hot-key combo boxes with the letters A to Z and
''' sets default selections, after which Load restores any saved values through clsSR under
''' "Options". OK checks the email check interval and SMTP port, saves the form through clsSR,
''' copies log size and recycle-bin choice into iLog and bRB and, when myMain is set, applies the
''' email timer interval, the default window and fresh hot-key registrations. Closing the form
''' clears myOpt and disposes it.
''' </summary>
Public Class frmOpt

    Public Sub New()
        InitializeComponent()
        For Each c As Char In "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            cboTSKey.Items.Add(CStr(c)) : cboEMKey.Items.Add(CStr(c)) : cboWSKey.Items.Add(CStr(c))
        Next
        cboDflt.SelectedIndex = 0 : cboRun.SelectedIndex = 0
        cboTSKey.Text = "T" : cboEMKey.Text = "E" : cboWSKey.Text = "W"
    End Sub

    Private Sub frmOpt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySR As New clsSR, myMisc As New clsMisc
        Try
            ' A failed restore only shows a message, and the constructor defaults stay in place.
            mySR.Restore("Options", Me)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        mySR.Dispose() : myMisc.Dispose()
    End Sub

    ''' <summary>
    ''' Saves the options and applies those the running program holds: log size, recycle bin,
    ''' email check interval, default window and hot keys.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim mySR As New clsSR, myMisc As New clsMisc
        Try
            ' OrElse keeps CInt from running on non-numeric text. Zero and negative values are
            ' refused as well.
            If Not IsNumeric(txtTim.Text) OrElse CInt(txtTim.Text) < 1 Then
                MsgBox("Please enter the number of minutes between email checks.", MsgBoxStyle.Exclamation)
                tabOpt.SelectedIndex = 1 : txtTim.Focus()
                ' Exit Try skips the save and the Close, so the form stays open, but the disposal
                ' after the Try still runs.
                Exit Try
            End If
            ' An empty port passes this check. Only non-empty, non-numeric text is refused.
            If txtPort.Text <> "" And Not IsNumeric(txtPort.Text) Then
                MsgBox("Please enter a valid SMTP port.", MsgBoxStyle.Exclamation)
                tabOpt.SelectedIndex = 1 : txtPort.Focus()
                Exit Try
            End If
            mySR.Save("Options", Me)
            iLog = nudLog.Value : bRB = chkRB.Checked
            If myMain IsNot Nothing Then
                ' Minutes become milliseconds for the timer, e.g. 5 gives 300000.
                myMain.timEml.Interval = CInt(txtTim.Text) * 60000
                myMisc.SetDflt(cboDflt.Text)
                Try
                    ' An unregistration failure is only logged, so that RegHotKeys still runs with
                    ' the new keys.
                    myMain.UnRegHotKey()
                Catch ex As Exception
                    myMisc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
                End Try
                myMain.RegHotKeys()
            End If
            Me.Close()
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        mySR.Dispose() : myMisc.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Extensions are stored in lowercase with a leading dot, e.g. " TXT " becomes ".txt", and
        ' one already in the list is not added again.
        Dim sExt As String = LCase(Trim(txtASCII.Text))
        If sExt = "" Then Exit Sub
        If Not sExt.StartsWith(".") Then sExt = "." & sExt
        If Not lstASCII.Items.Contains(sExt) Then lstASCII.Items.Add(sExt)
        txtASCII.Text = ""
    End Sub

    Private Sub btnRmv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRmv.Click
        If lstASCII.SelectedIndex <> -1 Then lstASCII.Items.RemoveAt(lstASCII.SelectedIndex)
    End Sub

    Private Sub frmOpt_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        myOpt = Nothing
        Me.Dispose()
    End Sub

End Class
