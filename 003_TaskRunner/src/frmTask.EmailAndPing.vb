' Supports the email and ping settings of the task form: it maintains the attachment list, trims
' text fields when focus leaves them and validates the email and ping inputs. Both check functions
' show a message, switch to the second tab and focus the offending field before returning False,
' so the caller must stop on False. PICheck also rewrites the host text when validation passes.
Imports System.Threading

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"


    Private Sub seDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles seDel.Click
        'Remove selected attachments from listbox.
        Dim myUtils As New clsMisc

        Try
            ' Answering No exits the Try without removing anything, and the helper is still
            ' disposed afterwards.
            If MsgBox("Are you sure you want to delete the selected Item(s)?", _
            MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then Exit Try

            ' Walking backwards keeps the indices of unvisited items valid while items are
            ' removed.
            For i As Int32 = seAtch.Items.Count - 1 To 0 Step -1
                If seAtch.SelectedIndices.Contains(i) Then seAtch.Items.RemoveAt(i)
            Next i

        Catch ex As Exception
            myUtils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myUtils.Dispose()
    End Sub


    Private Sub RmvBlanks(ByVal sender As Object, ByVal e As EventArgs) _
    Handles txtName.Leave, txtDaily.Leave, txtCEml.Leave, txtSS.Leave, bdAddr.Leave
        ' The Text member is resolved at run time, so this one handler serves every listed
        ' control.
        sender.Text = sender.Text.Trim
    End Sub

    Private Sub seAtch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles seAtch.SelectedIndexChanged
        ' The delete button stays enabled only while at least one attachment is selected.
        If seAtch.SelectedItems.Count = 0 Then
            seDel.Enabled = False
        Else
            seDel.Enabled = True
        End If
    End Sub

#End Region

#Region "Private Methods"

    Private Function SECheck() As Boolean

        ' Commas become semicolons so address lists use a single separator.
        seTo.Text = seTo.Text.Replace(",", ";")
        seCC.Text = seCC.Text.Replace(",", ";")

        If InStr(seTo.Text, "@") = 0 Or InStr(seTo.Text, ".") = 0 Then
            MsgBox("Please enter a valid To: Address.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            seTo.Focus()
            Return False
        ElseIf seCC.Text <> "" And (InStr(seCC.Text, "@") = 0 Or InStr(seCC.Text, ".") = 0) Then
            MsgBox("Please enter a valid CC: Address.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            seCC.Focus()
            Return False
        ElseIf seSub.Text = "" Then
            MsgBox("Please enter a Subject for the email.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            seSub.Focus()
            Return False
        ElseIf seBody.Text = "" Then
            MsgBox("Please enter some text for the email Body.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            seBody.Focus()
            Return False
        ElseIf seFmt.Text = "HTML" And seBody.Text = "<html>" & vbCrLf & "<body>" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "</body>" & vbCrLf & "</html>" Then
            MsgBox("Please enter some HTML for the email Body.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            seBody.Focus()
            Return False
        End If

        Return True
    End Function

    Private Function PICheck() As Boolean

        ' A name without a dot, such as "localhost", fails this check.
        If piIP.Text.Trim = "" Or piIP.Text.Trim.Length < 3 Or InStr(piIP.Text, ".") = 0 Then
            MsgBox("Please enter a valid IP or Host Name.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            piIP.Focus()
            Return False
        ElseIf piTO.Text.Trim = "" Or Not IsNumeric(piTO.Text.Trim) Then
            MsgBox("Please enter a valid Timeout value.", MsgBoxStyle.Exclamation)
            tabMain.SelectedIndex = 1
            piTO.Focus()
            Return False
        End If

        piIP.Text = Replace(LCase(piIP.Text), "http://", "")
        If LCase(Mid(piIP.Text, 1, 4)) = "www." Then piIP.Text = Mid(piIP.Text, 5)

        Return True
    End Function

#End Region

End Class
