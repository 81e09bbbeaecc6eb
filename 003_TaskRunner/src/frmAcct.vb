''' <summary>
''' Edits one email account's settings in a dialog and saves them. Load fills in defaults and, when
''' CurAcct holds a name, restores the saved control values for "Eml(&lt;name&gt;)". While this
''' happens, bRestoring stops the change handlers from overwriting the restored port or showing the
''' Gmail notice. The type, SSL and reading-mode handlers keep server, port and enabled states
''' consistent as the user edits, and each text box is trimmed on Leave. OK validates the fields,
''' rejects a name already used by another row in myEml.lvwEml, deletes the rows stored under the
''' old name, then saves under the new name, inserts a tblEM row and refreshes the list; WndProc
''' holds back a shutdown query while dtTasks has rows or a shutdown-type schedule is active.
''' </summary>
Public Class frmAcct
    ''' <summary>
    ''' True only inside frmAcct_Load, including its Finally block, so handlers fired by setting
    ''' defaults or restoring values can tell programmatic changes from user edits.
    ''' </summary>
    Dim bRestoring As Boolean
    ''' <summary>
    ''' Holds the account name being edited; empty or Nothing means a new account. btnOK_Click uses
    ''' it to find and delete the old rows, so a renamed account replaces its earlier entry.
    ''' </summary>
    Dim sCurAcct As String

    Public Property CurAcct() As String
        Get
            Return sCurAcct
        End Get
        Set(ByVal value As String)
            sCurAcct = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on both a type change and an SSL toggle, so the port follows both. For example, IMAP
    ''' with SSL gives 993 and without SSL gives 143. Gmail and Hotmail always get 993 whatever the
    ''' SSL box shows. Any other type text leaves the port as it is.
    ''' </summary>
    Private Sub UpdtPort(sender As Object, e As System.EventArgs) Handles cboType.SelectedIndexChanged, chkSSL.CheckedChanged
        If Not bRestoring Then
            If cboType.Text = "Gmail" Or cboType.Text = "Hotmail" Then
                txtPort.Text = "993"
            ElseIf cboType.Text = "POP" Then
                If chkSSL.Checked = True Then
                    txtPort.Text = "995"
                Else
                    txtPort.Text = "110"
                End If
            ElseIf cboType.Text = "IMAP" Then
                If chkSSL.Checked = True Then
                    txtPort.Text = "993"
                Else
                    txtPort.Text = "143"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When cboType_SelectedIndexChanged sets chkSSL.Checked to True, CheckedChanged fires if the
    ''' value changes, and UpdtPort runs again.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        If cboType.Text = "Gmail" Or cboType.Text = "Hotmail" Then
            If cboType.Text = "Gmail" Then
                txtSvr.Text = "imap.gmail.com"
            ElseIf cboType.Text = "Hotmail" Then
                txtSvr.Text = "imap-mail.outlook.com"
            End If
            chkSSL.Checked = True
            txtSvr.Enabled = False
            txtPort.Enabled = False
            chkSSL.Enabled = False

            If Not bRestoring And cboType.Text = "Gmail" Then
                MsgBox("NOTE: Gmail access will not work until you enable IMAP and permit access from less secure apps." & vbLf & vbLf & "To enable IMAP: Go to your Gmail Settings, select ""Forwarding and POP/IMAP"", then select ""Enable IMAP"" and save your settings." & vbLf & vbLf & "To permit less secure apps: Go to your Google ""My Account"" settings, select ""Sign-in & Security"", then select ""Connected apps & sites"", then turn on ""Allow less secure apps"".", MsgBoxStyle.Information)
            End If
        Else
            ' Clears the server only when it still holds one of the two preset hosts, so a host
            ' the user typed for POP or IMAP survives a type change.
            If txtSvr.Text.ToLower = "imap.gmail.com" Or txtSvr.Text.ToLower = "imap-mail.outlook.com" Then
                txtSvr.Text = ""
                chkSSL.Checked = False
            End If
            txtSvr.Enabled = True
            txtPort.Enabled = True
            chkSSL.Enabled = True
        End If
    End Sub

    Private Sub cboRead_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboRead.SelectedIndexChanged
        ' Sets the label, the enabled state and the autocomplete source for each reading mode. The
        ' Browse button is enabled only in the application mode, since only that mode takes a file
        ' path.
        If cboRead.Text = "Default Email Client" Then
            lblRead.Text = ""
            txtRead.Enabled = False
            btnRead.Enabled = False
            txtRead.AutoCompleteSource = AutoCompleteSource.None
        ElseIf cboRead.Text = "Open Application..." Then
            lblRead.Text = "Application:"
            txtRead.Enabled = True
            btnRead.Enabled = True
            txtRead.AutoCompleteSource = AutoCompleteSource.FileSystem
        ElseIf cboRead.Text = "Open Website..." Then
            lblRead.Text = "Website:"
            txtRead.Enabled = True
            btnRead.Enabled = False
            txtRead.AutoCompleteSource = AutoCompleteSource.AllUrl
        End If
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        Dim myMisc As New clsMisc
        Try
            Dim sChosen As String = myMisc.FileBrowse("Select the application used to read email...", "Executables (*.exe)|*.exe")
            ' An empty result leaves the current path in the box unchanged.
            If sChosen <> "" Then txtRead.Text = sChosen
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myMisc.Dispose()
    End Sub

    Private Sub chkWav_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkWav.CheckedChanged
        ' Enables the wav path box and its Browse button only while the sound option is checked.
        If chkWav.Checked = True Then
            txtWav.Enabled = True
            btnWav.Enabled = True
        Else
            txtWav.Enabled = False
            btnWav.Enabled = False
        End If
    End Sub

    Private Sub btnWav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWav.Click
        Dim myMisc As New clsMisc
        Try
            Dim sChosen As String = myMisc.FileBrowse("Select the wav file to play when new email arrives...", "Wav Files (*.wav)|*.wav")
            If sChosen <> "" Then txtWav.Text = sChosen
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myMisc.Dispose()
    End Sub

    Private Sub RmvBlanks(sender As Object, e As EventArgs) Handles txtName.Leave, txtSvr.Leave, txtPort.Leave, txtUser.Leave, txtPass.Leave, txtRead.Leave, txtWav.Leave
        ' Uses late binding on sender, so this handler works for any wired control that has a Text
        ' property.
        sender.Text = Trim(sender.Text)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim mySR As New clsSR
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Dim itmX As ListViewItem
        Try
            ' Moving focus to the button raises Leave on the box being edited, so RmvBlanks trims
            ' it before the checks below read it.
            btnOK.Focus()
            If Trim(txtName.Text) = "" Then
                MsgBox("Please enter an Account name.", MsgBoxStyle.Information)
                txtName.Focus()
                Exit Try
            ElseIf InStr(txtName.Text, "\") > 0 Or InStr(txtName.Text, "/") > 0 Or InStr(txtName.Text, ":") > 0 Or InStr(txtName.Text, "*") > 0 Or InStr(txtName.Text, "?") > 0 Or InStr(txtName.Text, Chr(34)) > 0 Or InStr(txtName.Text, "<") > 0 Or InStr(txtName.Text, ">") > 0 Or InStr(txtName.Text, "|") > 0 Then
                MsgBox("Invalid character in Account Name.", MsgBoxStyle.Exclamation)
                txtName.Focus()
                Exit Try
            ElseIf Trim(txtSvr.Text) = "" Then
                MsgBox("Please enter a Server Name.", MsgBoxStyle.Exclamation)
                txtSvr.Focus()
                Exit Try
            ElseIf Trim(txtPort.Text) = "" Or Not IsNumeric(txtPort.Text) Then
                MsgBox("Invalid Port.", MsgBoxStyle.Exclamation)
                txtPort.Focus()
                Exit Try
            ElseIf Trim(txtUser.Text) = "" Then
                MsgBox("Please enter a Username.", MsgBoxStyle.Exclamation)
                txtUser.Focus()
                Exit Try
            ElseIf Trim(txtPass.Text) = "" Then
                MsgBox("Please enter a Password.", MsgBoxStyle.Exclamation)
                txtPass.Focus()
                Exit Try
            ElseIf cboRead.Text = "Open Application..." And Trim(txtRead.Text) = "" Then
                MsgBox("Please choose an application used to read email.", MsgBoxStyle.Exclamation)
                txtRead.Focus()
                Exit Try
            ElseIf cboRead.Text = "Open Website..." And Trim(txtRead.Text) = "" Then
                MsgBox("Please choose a website used to read email.", MsgBoxStyle.Exclamation)
                txtRead.Focus()
                Exit Try
            ElseIf chkWav.Checked = True And Not IO.File.Exists(txtWav.Text) Then
                MsgBox("The wav file you entered does not exist.", MsgBoxStyle.Exclamation)
                txtWav.Focus()
                Exit Try
            ElseIf chkPop.Checked = False And chkWav.Checked = False Then
                MsgBox("You must chose at least one method of notification.", MsgBoxStyle.Exclamation)
                Exit Try
            Else
                For Each itmX In myEml.lvwEml.Items
                    ' Skips the row whose name is exactly CurAcct, so an account can keep its own
                    ' name. The compare that follows ignores case: editing "Work" and typing
                    ' "work" is allowed, while a different row named "WORK" blocks it.
                    If (itmX.SubItems(1).Text <> CurAcct Or CurAcct Is Nothing) AndAlso LCase(itmX.SubItems(1).Text) = LCase(txtName.Text) Then
                        MsgBox("That Account Name already exists. Please choose a different name.", MsgBoxStyle.Exclamation)
                        txtName.Focus()
                        Exit Try
                    End If
                Next

                'delete the old entry if it exists
                myDB.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='eml(" & Replace(LCase(CurAcct), "'", "''") & ")'", True)
                ' Both deletes run before the save and insert. This order means an unchanged name
                ' is deleted and then rewritten rather than duplicated. Single quotes are doubled
                ' so the name fits inside the SQL string literal.
                myDB.RunSQL("DELETE FROM tblEM WHERE LOWER(ItmNm)='" & Replace(LCase(CurAcct), "'", "''") & "'", True)

                ' Saves the form under the key that frmAcct_Load restores from.
                mySR.Save("Eml(" & txtName.Text & ")", Me)
                ' A new row starts with a waiting status in Display, the chosen type in ActTyp,
                ' and the fixed values '0' and '1' in ActNew and ActImg.
                myDB.RunSQL("INSERT INTO tblEM (ItmNm,Display,ActTyp,ActNew,ActImg) VALUES('" & Replace(txtName.Text, "'", "''") & "','" & Replace(txtName.Text, "'", "''") & " - Waiting for next Email Check','" & cboType.Text & "','0','1')", True)
                'refresh the listview if the email window is open
                If Not myEml Is Nothing Then myEml.ItemRefresh(Nothing)
                ' The dialog closes only after a successful save; each failed check above leaves
                ' it open with focus on the field at fault.
                Me.Close()
            End If
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        itmX = Nothing
        mySR.Dispose()
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim myDB As New clsDB
        Dim myMisc As New clsMisc
        Try
            Select Case msg.Msg
                ' Only this message is intercepted; every other message goes to the base
                ' procedure.
                Case &H11
                    'user is attempting to shut down
                    If dtTasks.Rows.Count = 0 And myDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                        'reset WndProc to the default procedure, so other apps can shut down
                        myDB.DBClose()
                        ' Passing the original message on lets the shutdown proceed. The database
                        ' is closed first, and the code treats a Nothing result from RunSQL as no
                        ' matching schedule.
                        MyBase.WndProc(msg)
                    Else
                        Dim myMsg As New System.Windows.Forms.Message
                        ' A new, separate message is sent to the base procedure in place of the
                        ' shutdown query, which is not passed on. MenuExit then receives the
                        ' original message code.
                        myMsg.Msg = &H1F
                        MyBase.WndProc(myMsg)
                        MenuExit(msg.Msg)
                    End If
                Case Else
                    MyBase.WndProc(msg)
            End Select
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myDB.Dispose()
        myMisc.Dispose()
    End Sub

    Private Sub frmAcct_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim mySR As New clsSR
        Dim myMisc As New clsMisc
        Try
            bRestoring = True
            ' Defaults are set before the restore so that saved values override them. Setting
            ' these indexes fires the change handlers while bRestoring is True.
            cboType.SelectedIndex = 0
            cboRead.SelectedIndex = 0
            chkPop.Checked = True
            chkWav.Checked = True
            txtWav.Text = sAPath & "\newemail.wav"

            If Trim(CurAcct) <> "" Then
                mySR.Restore("Eml(" & CurAcct & ")", Me)
            Else
                ' Only a new account gets this title; an existing one keeps the form's designer
                ' title.
                Me.Text = "Add New Email Account"
            End If

            Me.ActiveControl = txtName
        Catch ex As Exception
            myMisc.LogHndlr("ErrTrace.log", ex.Message & ControlChars.NewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            ' Any failure while loading closes the dialog instead of leaving it half filled.
            Me.Close()
        Finally
            ' Reset in Finally so later user edits update the port and show the Gmail notice even
            ' after a failed load.
            bRestoring = False

            mySR.Dispose()
            myMisc.Dispose()
        End Try
    End Sub

End Class
