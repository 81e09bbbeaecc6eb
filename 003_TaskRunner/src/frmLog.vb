Option Strict Off
Option Explicit On
Imports TaskRunner.modMain
Public Class frmLog

    ''' <summary>
    ''' Both the form and the log box are handled, so Escape closes the window whichever has the key
    ''' press.
    ''' </summary>
    Private Sub frmLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress, txtLog.KeyPress
        If e.KeyChar = Chr(Keys.Escape) Then
            Close()
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim WM As Message
        Dim DB As New modFunc.clsDB
        Dim MISC As New modFunc.clsMisc

        Try
            If msg.Msg = 17 Then ' WM_QUERYENDSESSION: the user wants to shut down
                Dim SQLstr As String = "SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'"
                'If there are no active tasks and no active shutdown tasks in the database, let the shutdown go ahead
                If dtTasks.Rows.Count = 0 And DB.RunSQL(SQLstr, True) Is Nothing Then
                    DB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                Else
                    'else, active tasks are present so, send WM_CANCELMODE and discard the windows shutdown
                    WM.Msg = 31
                    ' Only WM_CANCELMODE reaches the default handler; the query itself is not
                    ' passed on, so the shutdown is held back.
                    MyBase.WndProc(WM)
                    MenuExit(msg.Msg)
                    Exit Try
                End If
            Else
                MyBase.WndProc(msg) ' otherwise, just perform default processing.
            End If
        Catch objError As System.Exception
            ' Errors are logged and shown, not rethrown, so the disposal below still runs for
            ' every message.
            MISC.LogHndlr("ErrTrace.log", objError.Message & vbNewLine & objError.StackTrace)
            MsgBox(objError.Message, MsgBoxStyle.Exclamation)
        End Try

        DB.Dispose()
        MISC.Dispose()

    End Sub

    Private Sub frmLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SR As New modFunc.clsSR
        Dim MISC As New modFunc.clsMisc
        ' Tag is the key the position is stored under; the closing handler saves under the same
        ' key.
        SR.Restore(CStr(Me.Tag), Me)
        txtLog.SelectionStart = txtLog.TextLength
        SR.Dispose()
        MISC.MemCleanup()
        MISC.Dispose()
    End Sub

    Private Sub frmLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim SR As New modFunc.clsSR
        Dim MISC As New modFunc.clsMisc
        SR.Save(CStr(Me.Tag), Me)
        SR.Dispose()
        Me.Dispose()
        MISC.MemCleanup()
        MISC.Dispose()
    End Sub

End Class
