' Shows the email-check items stored in table tblEM in a list view, with the main menu, context
' menu and toolbar all sending their commands to the same handlers. ItemRefresh either reloads the
' whole list or updates one row in place. ItemDel removes an item's rows from three tables and
' then reloads the list. UpdtBtns enables each command from the current selection and the item
' count. A shared thrEml reference allows only one check to start at a time and blocks deletes
' while a check runs. WndProc handles the operating system's shutdown query, and Load and Closing
' restore and save window state under the key "EM".
Option Explicit On

Imports System.Windows.Forms
Imports System.Threading

Public Class frmEml
    Inherits System.Windows.Forms.Form

    Dim arrFldr As ArrayList

    ''' <summary>
    ''' Also reached from the toolbar's Run button. A check starts only when thrEml is Nothing, so
    ''' clicking again while one is running does nothing. ItemDel reads the same reference and
    ''' refuses to delete while it is set.
    ''' </summary>
    Private Sub RunCheck(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRun.Click, ctmRun.Click
        Dim myEM As New clsEM

        If thrEml Is Nothing Then
            thrEml = New BGWThread(AddressOf myEM.CheckEmail)
            thrEml.Start()
        End If

        myEM.Dispose()
    End Sub

    Private Sub mnuXEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuXEM.Click
        MenuCls("myEml")
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Passes -1 here, whereas WndProc passes the shutdown message code &H11 to the same
        ' routine.
        MenuExit(-1)
    End Sub

    Private Sub mnuTRL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTRL.Click
        MenuTRLog()
    End Sub

    Private Sub mnuTSL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTSL.Click
        MenuTSLog()
    End Sub

    Private Sub mnuEML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEML.Click
        MenuEMLog()
    End Sub

    Private Sub mnuTS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTS.Click
        MenuSch()
    End Sub

    Private Sub mnuEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEM.Click
        MenuEMon()
    End Sub

    Private Sub mnuWS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWS.Click
        MenuSrch()
    End Sub

    Private Sub mnuOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpt.Click
        MenuOpt("")
    End Sub

    Private Sub mnuTH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTH.Click
        MenuTH()
    End Sub

    Private Sub mnuOH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOH.Click
        MenuOH()
    End Sub

    Private Sub mnuTF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTF.Click
        MenuTF()
    End Sub

    Private Sub mnuAbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbt.Click
        MenuAbout()
    End Sub

    ''' <summary>
    ''' Chooses the action by the button's Tag string, and a tag that matches none of the branches
    ''' does nothing. A clsEM is created for every click, though only the Read branch uses it.
    ''' </summary>
    Private Sub tbrEml_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrEml.ButtonClick
        Dim myEM As New clsEM

        If e.Button.Tag = "New" Then
            NewAcct()
        ElseIf e.Button.Tag = "Prop" Then
            AcctProp()
        ElseIf e.Button.Tag = "Read" Then
            ' SubItems(1) holds the item name from column 0 of tblEM, as ItemRefresh builds each
            ' row.
            myEM.ReadEml(lvwEml.FocusedItem.SubItems(1).Text)
        ElseIf e.Button.Tag = "Run" Then
            RunCheck(sender, e)
        ElseIf e.Button.Tag = "Delete" Then
            ItemDel()
        ElseIf e.Button.Tag = "Exit" Then
            Me.Close()
        End If

        myEM.Dispose()
    End Sub

    Private Sub lvwEml_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwEml.SelectedIndexChanged
        UpdtBtns()
    End Sub

    ''' <summary>
    ''' Runs when the context menu or the File menu opens, so the enabled state matches the current
    ''' selection before the menu appears.
    ''' </summary>
    Private Sub ctmEml_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctmEml.Popup, mnuFile.Popup
        UpdtBtns()
    End Sub

    Private Sub ctmAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click, ctmNew.Click
        NewAcct()
    End Sub

    Private Sub ctmProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProp.Click, ctmProp.Click
        AcctProp()
    End Sub

    ''' <summary>
    ''' Double-clicking a list row opens the item the same way as the Read command.
    ''' </summary>
    Private Sub ctmRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRead.Click, lvwEml.DoubleClick, ctmRead.Click
        Dim myEM As New clsEM

        myEM.ReadEml(lvwEml.FocusedItem.SubItems(1).Text)
        myEM.Dispose()
    End Sub

    Private Sub ctmDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click, ctmDelete.Click
        ItemDel()
    End Sub

    ''' <summary>
    ''' Called with no argument, it rebuilds the whole list from tblEM. Called with an item name, it
    ''' updates only the matching row already in the list and adds no new rows. Any
    ''' ThreadAbortException is ignored without a message, while other errors are logged and shown.
    ''' </summary>
    Public Sub ItemRefresh(Optional ByVal sItm As String = Nothing)
        Dim arrListing As ArrayList
        Dim myDB As New clsDB
        Dim myMsc As New clsMisc
        Dim dtResults As DataTable
        Dim lngCnt As Integer, intImg As Integer
        Dim lviListing As ListViewItem

        Try
            If sItm Is Nothing Then
                dtResults = myDB.RunSQL("SELECT * FROM tblEM ORDER BY ItmNm", False)

                ' The list is cleared before the null check, so a query that returns nothing
                ' leaves the list empty rather than stale.
                lvwEml.Items.Clear()

                If dtResults Is Nothing Then Exit Try

                arrListing = New ArrayList

                For lngCnt = 0 To dtResults.Rows.Count - 1
                    ' Maps table columns to list columns: column 1 is the row text, and column 0
                    ' is SubItems(1), the key used by the read, delete and property commands.
                    ' Columns 2, 3 and 4 follow in order. Column 4 also sets the image index, so a
                    ' row whose column 4 is 2 shows "2" in the last column and uses image 2.
                    arrListing.Add(New ListViewItem(New String() {dtResults.Rows(lngCnt).Item(1), dtResults.Rows(lngCnt).Item(0), _
                            dtResults.Rows(lngCnt).Item(2), dtResults.Rows(lngCnt).Item(3).ToString, CStr(dtResults.Rows(lngCnt).Item(4))}, _
                            CType(dtResults.Rows(lngCnt).Item(4), Integer)))
                Next

                ' All rows are added in a single AddRange call rather than one at a time.
                lvwEml.Items.AddRange(CType(arrListing.ToArray(GetType(ListViewItem)), ListViewItem()))
            Else
                ' Each single quote is doubled so the name fits inside an SQL string literal, and
                ' both sides are lower-cased so the match ignores case. For example, O'Neil
                ' becomes o''neil.
                dtResults = myDB.RunSQL("SELECT * FROM tblEM WHERE LOWER(ItmNm)='" & Replace(LCase(sItm), "'", "''") & "'", False)

                If dtResults Is Nothing Then Exit Try

                ' Only the first returned row is used.
                intImg = CType(dtResults.Rows(0).Item(4), Integer)

                For Each lviListing In lvwEml.Items
                    ' The match compares against the database key in column 0, not against sItm as
                    ' passed in.
                    If lviListing.SubItems(1).Text = dtResults.Rows(0).Item(0) Then
                        lviListing.Text = dtResults.Rows(0).Item(1)
                        lviListing.SubItems(2).Text = dtResults.Rows(0).Item(2)
                        lviListing.SubItems(3).Text = dtResults.Rows(0).Item(3).ToString()
                        lviListing.SubItems(4).Text = CStr(dtResults.Rows(0).Item(4))
                        lviListing.ImageIndex = intImg

                        Exit For
                    End If
                Next lviListing

            End If

            ' Reapplies the list view's sort on both paths, because changed text can move a row.
            lvwEml.Sort()

        Catch exThread As System.Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox("Could not refresh display. Details: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

        dtResults = Nothing
        arrListing = Nothing

        myDB.Dispose()
        myMsc.Dispose()
    End Sub

    Private Sub frmEml_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress, tbrEml.KeyPress, lvwEml.KeyPress

        ' Character 27 is Escape, which closes the window from the form, toolbar or list.
        If e.KeyChar = ChrW(27) Then Me.Close()

    End Sub

    ''' <summary>
    ''' The first time it runs, it shows a notice about blocked POP3 and IMAP ports. It then opens a
    ''' blank account dialog.
    ''' </summary>
    Private Sub NewAcct()
        Dim myDB As New clsDB
        Dim myMsc As New clsMisc
        Dim myFrm As frmAcct
        Dim frmMe As frmInfo

        Try
            ' RunSQL returning Nothing means no EmlInfo row exists, so the notice has not yet been
            ' dismissed for good.
            If myDB.RunSQL("SELECT VarVal from tblVars WHERE VarNm='EmlInfo'", True) Is Nothing Then
                frmMe = New frmInfo
                frmMe.lblMsg.Text = "Please note: The ports used to check POP3 and IMAP email are often blocked by commercial firewalls (primarily at large corporations)." & ControlChars.Lf & ControlChars.Lf & "If you are using TaskRunner from behind one of these firewalls (i.e. at work), then chances are the Email Check will fail. Sorry, blame your company, not me. :o)" & ControlChars.Lf & ControlChars.Lf & "However, if the Email Check fails and you are using TaskRunner from home (or know that your work doesn't block these ports), please report the issue at the TaskRunner forums: http://forum.example/trforum"

                frmMe.ShowDialog()
                ' Only a Yes answer stores the marker row. Any other answer shows the notice again
                ' the next time.
                If frmMe.DialogResult = Windows.Forms.DialogResult.Yes Then
                    myDB.RunSQL("INSERT INTO tblVars (VarNm, VarVal) VALUES ('EmlInfo','Ignore')", True)
                End If

                If Not frmMe Is Nothing Then frmMe.Dispose()
                frmMe = Nothing
            End If

            myFrm = New frmAcct

            myFrm.ShowDialog()
            If Not myFrm Is Nothing Then myFrm.Dispose()
            myFrm = Nothing

            UpdtBtns()
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the account dialog for the focused row by setting CurAcct to that row's key before the
    ''' dialog is shown.
    ''' </summary>
    Private Sub AcctProp()
        Dim myMsc As New clsMisc
        Dim myFrm As frmAcct

        Try
            myFrm = New frmAcct

            myFrm.CurAcct = lvwEml.FocusedItem.SubItems(1).Text
            myFrm.ShowDialog()
            If Not myFrm Is Nothing Then myFrm.Dispose()
            myFrm = Nothing

            UpdtBtns()
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Removes each selected item from tblEM, tblEmls and tblObjs. In tblObjs the name is wrapped
    ''' as eml(name), so an item "Home" deletes ObjNm 'eml(home)'. All matches ignore case and
    ''' double any single quotes.
    ''' </summary>
    Private Sub ItemDel()
        Dim myDB As New clsDB
        Dim myMsc As New clsMisc
        Dim lviItem As ListViewItem

        Try
            If Not thrEml Is Nothing Then
                MsgBox("Email Check is currently running... please wait.", MsgBoxStyle.Information)
                ' Jumping to xExit skips the deletes and the refresh, but the database and helper
                ' objects are still disposed.
                GoTo xExit
            End If

            If MsgBox("Are you sure you want to delete the selected Item(s)?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm Delete") = MsgBoxResult.No Then GoTo xExit

            For Each lviItem In lvwEml.SelectedItems
                myDB.RunSQL("DELETE FROM tblEM WHERE LOWER(ItmNm)='" & Replace(LCase(lviItem.SubItems(1).Text), "'", "''") & "'", True)
                myDB.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='eml(" & Replace(LCase(lviItem.SubItems(1).Text), "'", "''") & ")'", True)
                myDB.RunSQL("DELETE FROM tblEmls WHERE LOWER(EmlNm)='" & Replace(LCase(lviItem.SubItems(1).Text), "'", "''") & "'", True)
            Next

            ' The whole list is reloaded instead of single rows, because several items may have
            ' been removed.
            ItemRefresh()
            UpdtBtns()
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

xExit:
        lviItem = Nothing

        myDB.Dispose()
        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Properties, Read and Delete need a selection, so they are enabled on all three menus and the
    ''' toolbar only when at least one row is selected. Run needs only a non-empty list.
    ''' </summary>
    Private Sub UpdtBtns()
        If lvwEml.SelectedItems.Count = 0 Then
            mnuProp.Enabled = False
            mnuRead.Enabled = False
            mnuDelete.Enabled = False
            ctmProp.Enabled = False
            ctmRead.Enabled = False
            ctmDelete.Enabled = False
            tbbProp.Enabled = False
            tbbRead.Enabled = False
            tbbDelete.Enabled = False
        Else
            mnuProp.Enabled = True
            mnuRead.Enabled = True
            mnuDelete.Enabled = True
            ctmProp.Enabled = True
            ctmRead.Enabled = True
            ctmDelete.Enabled = True
            tbbProp.Enabled = True
            tbbRead.Enabled = True
            tbbDelete.Enabled = True
        End If

        If lvwEml.Items.Count = 0 Then
            mnuRun.Enabled = False
            ctmRun.Enabled = False
            tbbRun.Enabled = False
        Else
            mnuRun.Enabled = True
            ctmRun.Enabled = True
            tbbRun.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Handles WM_QUERYENDSESSION, the query sent when Windows is shutting down. Shutdown goes
    ''' ahead only if dtTasks has no rows and tblTS has no active schedule whose type contains
    ''' "shutdown". Otherwise the message is not passed on, the open menu is dismissed, and MenuExit
    ''' receives the message code.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim myDB As New clsDB
        Dim myMsc As New clsMisc
        Dim msgEm As System.Windows.Forms.Message

        Try
            If msg.Msg = &H11 Then  'WM_QUERYENDSESSION
                'Window being shut down by OS. Don't close if tasks exist that shutdown Windows
                If dtTasks.Rows.Count = 0 And myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    myDB.DBClose()
                    MyBase.WndProc(msg)
                    GoTo xExit
                End If

                'below restores menu if shutdown is cancelled
                msgEm.Msg = &H1F 'WM_CANCELMODE
                ' msgEm is a new Message with only Msg set. Passing it to the base class as
                ' WM_CANCELMODE closes any menu left open by the shutdown attempt.
                MyBase.WndProc(msgEm)
                MenuExit(msg.Msg)
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

xExit:
        myDB.Dispose()
        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Restores saved window state under the key "EM", then sets the command states. If the restore
    ''' fails, the error is logged and shown, and the form closes.
    ''' </summary>
    Private Sub frmEml_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySR As New clsSR
        Dim myMsc As New clsMisc

        Try
            mySR.Restore("EM", Me)
            UpdtBtns()
        Catch ex As Exception
            myMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Me.Close()
        End Try

        mySR.Dispose()
        myMsc.Dispose()
    End Sub

    ''' <summary>
    ''' Saves window state under the same "EM" key that Load reads. Closing is never cancelled here.
    ''' The shared myEml reference is disposed and cleared before MemCleanup runs.
    ''' </summary>
    Private Sub frmEml_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim mySR As New clsSR
        Dim myMsc As New clsMisc

        mySR.Save("EM", Me)
        mySR.Dispose()

        If Not myEml Is Nothing Then myEml.Dispose()
        myEml = Nothing

        myMsc.MemCleanup()
        myMsc.Dispose()
    End Sub

End Class
