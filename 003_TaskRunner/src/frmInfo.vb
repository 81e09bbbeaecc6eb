' Reports the checkbox state back to the caller as the dialog result when OK is clicked.
Option Strict On
Option Explicit On

Public Class frmInfo

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Checked maps to Yes, unchecked to No.
        If chkOpt.Checked Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = Windows.Forms.DialogResult.No
        End If
        Me.Close()
    End Sub


End Class
