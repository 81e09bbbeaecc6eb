' About dialog that opens a mail link and a web page through clsMisc, and watches for the shutdown
' window message so it can run the exit routine. Each handler creates its own helpers, logs
' failures to ErrTrace.log and shows a message box, then disposes the helpers.
Imports System
Imports System.Data.OleDb
Imports System.Data.ODBC
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the support address through the default mail handler; an error is logged and shown
    ''' rather than passed on.
    ''' </summary>
    Private Sub lnkEml_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEml.LinkClicked
        Dim util As New clsMisc
        Try
            util.OpenBrowser("mailto:support@exampledev.example")
        Catch ex As Exception
            util.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        util.Dispose()
    End Sub

    ''' <summary>
    ''' If the browser cannot be launched, the user gets a message naming the site to visit
    ''' manually.
    ''' </summary>
    Private Sub lnkHome_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHome.LinkClicked
        Dim util As New clsMisc
        Try
            util.OpenBrowser("http://www.exampledev.example/software/")
        Catch ex As Exception
            util.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox("An error occured while trying to access exampledev.example. Please visit exampledev.example/software to access the TaskRunner website.", MsgBoxStyle.Information)
        End Try
        util.Dispose()
    End Sub

    ''' <summary>
    ''' Every message other than the shutdown one goes straight to the base form procedure.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Dim myDB As New clsDB
        Dim util As New clsMisc
        Try
            'Watch for shutdown message:
            If msg.Msg = 17 Then
                ' And does not short-circuit, so the query runs even when dtTasks has rows. The
                ' base handler gets the message only when dtTasks is empty and the query returns
                ' Nothing.
                If dtTasks.Rows.Count = 0 And _
                myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' " & _
                    "AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    'There aren't any shutdown schedules that require montioring.
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                Else
                    'shutdown event. perform emergency operations.
                    Dim msg2 As New Message
                    ' The base form processes message 31 before MenuExit receives the original
                    ' message number; the shutdown message itself is not forwarded.
                    msg2.Msg = 31
                    MyBase.WndProc(msg2)
                    Call MenuExit(msg.Msg)
                    Exit Try
                End If
            End If

            MyBase.WndProc(msg)
        Catch ex As Exception
            util.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' Disposal follows the Try block, so it also runs after Exit Try and after a caught error.
        myDB.Dispose()
        util.Dispose()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
End Class
