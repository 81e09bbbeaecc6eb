''' <summary>
''' Shows a wait dialog with a message and a progress bar that loops while bDfltInc is set. Cancel
''' asks the background worker bgw to stop and keeps the dialog responsive until it does. Closing
''' always disposes and clears the shared myWait reference.
''' </summary>
Public Class frmWait
    Dim bDfltInc As Boolean

    Public Sub New(ByVal sMsg As String, ByVal bDftInc As Boolean)
        InitializeComponent()
        lblWait.Text = sMsg : bDfltInc = bDftInc
        ' Turns off the cross-thread check so other threads can update lblWait and the bar without
        ' an exception.
        CheckForIllegalCrossThreadCalls = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim clsM As New clsMisc

        If MsgBox("Are you sure you want to cancel the operation?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        Try
            lblWait.Text = "Canceling operation... please wait." & Chr(10) & Chr(10) & "Please note that this may take several moments."
            ' Forces the bar to keep moving while the worker winds down.
            bDfltInc = True : btnCancel.Enabled = False : btnCancel.Text = "Please Wait"
            bgw.CancelAsync()
            ' Polls every half second and pumps messages so timer ticks and the worker's
            ' completion events still run.
            Do While bgw.IsBusy
                Application.DoEvents()
                System.Threading.Thread.Sleep(500)
            Loop
        Catch ex As Exception
            clsM.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            clsM.LogHndlr("TRErr.log", "Error occured while trying to cancel the operation. Details: " & ex.Message)
        Finally
            ' Whether the wait ends or fails, the bar stops and the dialog closes.
            bDfltInc = False : Me.Close()
        End Try
        clsM.Dispose()
    End Sub

    Private Sub timWait_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timWait.Tick

        If bDfltInc Then
            ' Resetting at the maximum makes the bar wrap around instead of stalling full.
            If prgWait.Value = prgWait.Maximum Then prgWait.Value = prgWait.Minimum
            prgWait.PerformStep()
        End If

    End Sub

    Private Sub frmWait_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myWait.Dispose() : myWait = Nothing
    End Sub

End Class
