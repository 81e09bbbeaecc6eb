' Dialog that lets the user pick local folders or remote FTP files and folders, with its behaviour
' chosen by the BrowseType string. Local types show a folder tree and a text box. FTP types log in
' with the server settings read from myTask and list one remote folder at a time. Remote
' navigation keeps the current folder as a list of names in alPath: GetPath turns that list into a
' slash path, and FTPFill lists the folder and then climbs back to the server's starting folder,
' so each later listing starts from the same place. Double-clicking a folder pushes a name onto
' the list, and the Back button, Backspace or the mouse back button pop one. OK, or a
' double-clicked file, fills SelectedPath and SubFolders for the caller, and closing the form
' saves its layout.
Imports System.ServiceProcess
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.IO

Public Class frmBrws
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Backing field of LastPath; btnOK_Click resets it to Nothing before building a result.
    ''' </summary>
    Private sLstPath As String
    ''' <summary>
    ''' Result handed to the caller: one entry for a local folder or a double-clicked remote file,
    ''' and one or more entries for an FTP multi-selection.
    ''' </summary>
    Private sSelPath As String()
    Private bSubFldr As Boolean
    Private sBrwsTyp As String
    ''' <summary>
    ''' Folder names from the server's starting folder down to the listed folder, one name per
    ''' level; an empty list means the starting folder. It is created only in the FTP branch of
    ''' Load.
    ''' </summary>
    Private alPath As ArrayList
    Private ftp As EnterpriseDT.Net.Ftp.FTPClient
    ''' <summary>
    ''' Extensions whose icons were already loaded; a known extension's position in this list is
    ''' used as its image index.
    ''' </summary>
    Private alIcon As ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property LastPath() As String
        Get
            Return sLstPath
        End Get
        Set(ByVal Value As String)
            sLstPath = Value
        End Set
    End Property

    Public Property SelectedPath() As String()
        Get
            Return sSelPath
        End Get
        Set(ByVal Value As String())
            sSelPath = Value
        End Set
    End Property

    Public Property SubFolders() As Boolean
        Get
            Return bSubFldr
        End Get
        Set(ByVal Value As Boolean)
            bSubFldr = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by parts: it starts with "Local" or "FTP", ends with "File" when files are listed,
    ''' contains "Dest" for single selection and contains "Add" to show chkSub instead of btnNew.
    ''' Load calls string methods on it, so it must be set before the form loads.
    ''' </summary>
    Public Property BrowseType() As String
        Get
            Return sBrwsTyp
        End Get
        Set(ByVal Value As String)
            sBrwsTyp = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives each name a leading slash after trimming its own slashes, e.g. {"pub", "docs/"} gives
    ''' "/pub/docs". sPath starts as Nothing, which &amp; treats as an empty string.
    ''' </summary>
    Private Function GetPath() As String
        Dim i As Integer
        Dim sPath As String

        If alPath.Count = 0 Then
            Return "/"
        End If

        For i = 0 To alPath.Count - 1
            sPath = sPath & "/" & alPath(i).Trim("/"c)
        Next
        Return sPath
    End Function

    ''' <summary>
    ''' Lists sFldr with folders as type "0" and image 0, and files as type "1", but files only when
    ''' BrowseType ends in "File". The server resolves sFldr from its current folder, so it relies
    ''' on the climb back at the end of the previous fill.
    ''' </summary>
    Private Sub FTPFill(ByVal sFldr As String)
        Dim fl As EnterpriseDT.Net.Ftp.FTPFile
        Dim alFiles As New ArrayList
        Dim tmpSort As clsSort
        Dim i As Integer

        lvwBrws.BeginUpdate()
        lvwBrws.Items.Clear()
        ftp.ChDir(sFldr)

        For Each fl In ftp.DirDetails(".")
            ' The server's own "." and ".." entries are never shown as rows.
            If Not (fl.Name = ".") And Not (fl.Name = "..") Then
                If fl.Dir Then
                    alFiles.Add(New ListViewItem(New String() {fl.Name, "0"}, 0))
                Else
                    If Me.BrowseType.EndsWith("File") Then
                        FileAdd(fl, alFiles)
                    End If
                End If
            End If
        Next

        lvwBrws.Items.AddRange(DirectCast(alFiles.ToArray(GetType(ListViewItem)), ListViewItem()))
        ' The sorter compares column 1, the "0"/"1" type column, as strings.
        tmpSort = New clsSort
        tmpSort.Column = 1
        tmpSort.SortType = CompType.csString
        lvwBrws.ListViewItemSorter = tmpSort
        lvwBrws.EndUpdate()

        'Return to root folder so that future checks are correct.
        For i = 1 To Split(Replace(sFldr, "\", "/"), "/").Length
            ' Climbs once per piece of the split path, e.g. "/pub/docs" splits into "", "pub" and
            ' "docs" and so climbs three times.
            ftp.CdUp()
        Next

        ' btnOK_Click reads this label back to return the current folder.
        lblAddr.Text = "Current Folder: " & GetPath()
        alFiles = Nothing
    End Sub

    ''' <summary>
    ''' Adds a file row to arr. An extension seen before reuses its image; a new one gets its icon
    ''' from GetIcon, which is appended to imgSml and to alIcon together so their positions stay in
    ''' step.
    ''' </summary>
    Private Sub FileAdd(ByVal fl As EnterpriseDT.Net.Ftp.FTPFile, ByRef arr As ArrayList)
        Dim sExt As String = LCase(Path.GetExtension(fl.Name))
        Dim ic As System.Drawing.Icon

        If alIcon.Contains(LCase(sExt)) Then
            arr.Add(New ListViewItem(New String() {fl.Name, "1"}, alIcon.IndexOf(sExt)))
        Else
            Try
                ic = GetIcon.GetExtIcon(sExt, True)
            Catch ex As Exception
                ' Without the shell's icon (a Windows call) the file is listed with no image.
                arr.Add(New ListViewItem(New String() {fl.Name, "1"}, -1))
                Return
            End Try
            imgSml.Images.Add(ic)
            alIcon.Add(LCase(sExt))
            arr.Add(New ListViewItem(New String() {fl.Name, "1"}, imgSml.Images.Count - 1))
        End If
    End Sub

    ''' <summary>
    ''' Image 0 is used for a top node in local mode, 2 for an expanded node and 1 for a collapsed
    ''' one. The selected image copies it so that selecting a node leaves its icon unchanged.
    ''' </summary>
    Private Sub ImageUpdt(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBrws.AfterCollapse, tvwBrws.AfterExpand, tvwBrws.AfterSelect
        If e.Node.Parent Is Nothing And Me.BrowseType.StartsWith("Local") Then
            e.Node.ImageIndex = 0
        ElseIf e.Node.IsExpanded Then
            e.Node.ImageIndex = 2
        Else
            e.Node.ImageIndex = 1
        End If
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    Private Sub lvwBrws_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwBrws.DoubleClick
        ' A second column of "0" marks a folder; VB converts the text to compare it with the
        ' number 0.
        If lvwBrws.FocusedItem.SubItems.Item(1).Text = 0 Then
            ' Pushed before filling so that GetPath includes the new folder.
            alPath.Add(lvwBrws.FocusedItem.Text)
            Try
                FTPFill(GetPath())
            Catch ex As Exception
                ' A folder the server refuses is left out of the path, and its parent is listed again.
                lvwBrws.EndUpdate()
                alPath.RemoveAt(alPath.Count - 1)
                MsgBox("Could not open the folder. Details: " & ex.Message, MsgBoxStyle.Exclamation)
                FTPFill(GetPath())
            End Try
        Else 'File
            ' Path relative to the starting folder with no leading slash, e.g. alPath {"pub"} and
            ' file "a.txt" give "pub/a.txt"; at the starting folder it is just the file name.
            Me.SelectedPath = New String() {IIf(alPath.Count = 0, "", GetPath().Trim("/"c) & "/") & lvwBrws.FocusedItem.Text}
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Mouse back button does what btnBack does, but only while btnBack is shown, which happens
    ''' only in FTP mode. It is wired to the form and to several controls so it works wherever the
    ''' release happens.
    ''' </summary>
    Private Sub MouseBack(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp, btnCancel.MouseUp, btnOK.MouseUp, btnBack.MouseUp, lvwBrws.MouseUp
        If btnBack.Visible And e.Button = MouseButtons.XButton1 Then
            If alPath.Count <> 0 Then
                alPath.RemoveAt(alPath.Count - 1)
            End If
            ' At the starting folder nothing is popped, but the list is still refilled.
            FTPFill(GetPath())
        End If
    End Sub

    ''' <summary>
    ''' Backspace does what btnBack does, under the same condition as MouseBack.
    ''' </summary>
    Private Sub KeyBack(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp, btnCancel.KeyUp, btnOK.KeyUp, btnBack.KeyUp, lvwBrws.KeyUp
        If btnBack.Visible And e.KeyCode = Keys.Back Then
            If alPath.Count <> 0 Then
                alPath.RemoveAt(alPath.Count - 1)
            End If
            FTPFill(GetPath())
        End If
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If alPath.Count <> 0 Then
            alPath.RemoveAt(alPath.Count - 1)
        End If
        FTPFill(GetPath())
    End Sub

    ''' <summary>
    ''' Creates a folder named by the user: on disk under the selected tree node in local mode, or
    ''' inside the listed remote folder otherwise. Blank input does nothing, and a name with a slash
    ''' or backslash is refused; other errors are logged to ErrTrace.log and shown.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim sPath As String
        Dim tmpMis As New clsMisc
        Dim dirNode, ndTmp As TreeNode
        Dim sFolder As String

        Try
            sFolder = InputBox("Please enter the name of the new folder...", "Add New Folder")
            If sFolder.Trim = "" Then Exit Try

            If Me.BrowseType.StartsWith("Local") Then
                ndTmp = Me.tvwBrws.SelectedNode
                ' Walks up from the selected node, putting each node's text in front of the path;
                ' the top node's third-from-last character is taken as the drive letter, e.g.
                ' "(C:)" > "Data" > "Logs" gives "C:\Data\Logs".
                Do
                    If ndTmp.Parent Is Nothing Then 'If it's the root node.
                        sPath = Microsoft.VisualBasic.Right(ndTmp.Text, 3).Substring(0, 1) & ":\" & sPath
                        Exit Do
                    Else
                        If sPath Is Nothing Then
                            sPath = ndTmp.Text
                        Else
                            sPath = ndTmp.Text & "\" & sPath
                        End If
                        ndTmp = ndTmp.Parent
                    End If
                Loop
                'Check for illegal characters
                If InStr(sFolder, "\") <> 0 Or InStr(sFolder, "/") <> 0 Then
                    MsgBox("Illegal characters in path.", MsgBoxStyle.Exclamation)
                    Exit Try
                End If

                If Not Directory.Exists(sPath & "\" & sFolder) Then
                    Directory.CreateDirectory(sPath & "\" & sFolder)
                End If
                ' The "*" child gives the new node an expand marker.
                dirNode = New TreeNode(sFolder)
                dirNode.ImageIndex = 1
                Me.tvwBrws.SelectedNode.Nodes.Add(dirNode)
                dirNode.Nodes.Add("*")
                If Not Me.tvwBrws.SelectedNode.IsExpanded Then
                    Me.tvwBrws.SelectedNode.Expand()
                End If
            Else
                'Check for illegal characters
                If InStr(sFolder, "\") <> 0 Or InStr(sFolder, "/") <> 0 Then
                    MsgBox("Illegal characters in path.", MsgBoxStyle.Exclamation)
                    Exit Try
                End If
                ' Uses the same relative form as a double-clicked file, e.g. "pub/New".
                ftp.MkDir(IIf(alPath.Count = 0, "", GetPath().Trim("/"c) & "/") & sFolder)
                ' The row is added directly instead of listing the folder again.
                lvwBrws.Items.Add(New ListViewItem(New String() {sFolder, "0"}, 0))
            End If
        Catch ex As Exception
            tmpMis.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        tmpMis.Dispose()
    End Sub

    ''' <summary>
    ''' Builds SelectedPath. In local mode it takes the text box with trailing backslashes trimmed,
    ''' which must exist, and stores the tree path in myTask.sLastPath. In FTP mode, with no row
    ''' selected below the starting folder, it returns the current folder. Otherwise it returns the
    ''' selected rows of the kind BrowseType asks for, or "/" when none match at the starting
    ''' folder. The form closes with OK only after a path has been set.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim item As ListViewItem
        Dim alPaths As ArrayList
        Dim tmpMis As New clsMisc

        Try
            Me.LastPath = Nothing
            If Me.BrowseType.StartsWith("Local") Then
                myTask.sLastPath = Me.tvwBrws.SelectedNode.FullPath
                ' E.g. " C:\Data\ " is checked as "C:\Data".
                If Not Directory.Exists(Me.txtFldr.Text.Trim.TrimEnd("\"c)) Then
                    MsgBox("The directory you entered does not exist.", MsgBoxStyle.Exclamation)
                    Me.txtFldr.Focus()
                    Exit Try
                End If
                Me.SelectedPath = New String() {Me.txtFldr.Text.Trim.TrimEnd("\"c)}
            ElseIf Me.BrowseType.StartsWith("FTP") Then
                If alPath.Count <> 0 And lvwBrws.SelectedItems.Count = 0 Then
                    ' E.g. "Current Folder: /pub/docs" becomes "/pub/docs".
                    Me.SelectedPath = New String() {Me.lblAddr.Text.Replace("Current Folder: ", "").Trim}
                Else
                    alPaths = New ArrayList
                    For Each item In lvwBrws.SelectedItems
                        If Me.BrowseType.EndsWith("File") Then
                            If item.SubItems.Item(1).Text = 1 Then
                                alPaths.Add(IIf(alPath.Count = 0, "", GetPath().Trim("/"c) & "/") & item.Text)
                            End If
                        Else
                            If item.SubItems.Item(1).Text = 0 Then
                                alPaths.Add(IIf(alPath.Count = 0, "", GetPath().Trim("/"c) & "/") & item.Text)
                            End If
                        End If
                    Next

                    If alPaths.Count = 0 Then
                        If alPath.Count = 0 Then
                            Me.SelectedPath = New String() {"/"}
                        Else
                            MsgBox("No items were selected.", MsgBoxStyle.Exclamation)
                            Exit Try
                        End If
                    Else
                        Me.SelectedPath = DirectCast(alPaths.ToArray(GetType(String)), String())
                    End If
                End If

            End If
            ' Copied in every mode that reaches this point, whether or not chkSub was shown.
            Me.SubFolders = Me.chkSub.Checked
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            tmpMis.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        tmpMis.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Message 17 reaches the base form normally only when dtTasks is empty and the query for an
    ''' active task whose schedule type contains "shutdown" returns Nothing. Otherwise the base form
    ''' gets a new message numbered 31 and MenuExit receives 17. Every other message passes straight
    ''' through. And does not short-circuit, so the query runs even when dtTasks has rows.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Dim msgNew As Message
        Dim tmpDB As New clsDB
        Dim tmpMis As New clsMisc

        Try
            If msg.Msg = 17 Then
                If dtTasks.Rows.Count = 0 And tmpDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    'No shutdown task is defined.
                    tmpDB.DBClose()
                    MyBase.WndProc(msg)
                    Exit Try
                Else
                    ' msgNew is a default Message with only its number set; the original message
                    ' is not passed to the base form.
                    msgNew.Msg = 31
                    MyBase.WndProc(msgNew)
                    MenuExit(msg.Msg)
                End If
            Else
                MyBase.WndProc(msg)
            End If
        Catch ex As Exception
            tmpMis.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        tmpDB.Dispose()
        tmpMis.Dispose()
    End Sub

    ''' <summary>
    ''' Restores the saved layout and then sets the form up for BrowseType. Any failure is logged to
    ''' ErrTrace.log, shown, and closes the form.
    ''' </summary>
    Private Sub frmBrws_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sFtpAddr As String
        Dim tmpSR As New clsSR
        Dim tmpDB As New clsDB
        Dim tmpMis As New clsMisc

        Try
            Try
                tmpSR.Restore("Browse", Me)
            Catch ez As Exception
                ' A restore that fails with an inner message starting with "type is not resolved
                ' for member" deletes the saved "browse" row from tblObjs and is tried once more.
                ' Other failures are rethrown carrying only the message.
                If ez.InnerException IsNot Nothing AndAlso LCase(ez.InnerException.Message) Like "type is not resolved for member*" Then
                    tmpDB.RunSQL("DELETE FROM tblObjs WHERE LOWER(ObjNm)='browse'", True)
                    tmpSR.Restore("Browse", Me)
                Else
                    Throw New System.Exception(ez.Message)
                End If
            End Try

            chkSub.Checked = False
            If Me.BrowseType.StartsWith("FTP") Then
                Try
                    sFtpAddr = Replace(myTask.bdAddr.Text, "ftp://", "").TrimEnd("/"c)
                    ftp = New EnterpriseDT.Net.Ftp.FTPClient
                    With ftp
                        .RemoteHost = sFtpAddr
                        .ControlPort = 21
                        .Timeout = 30000
                    End With
                    If Not ftp.Connected Then ftp.Connect()
                    ftp.Login(myTask.bdUser.Text, myTask.bdPass.Text)
                    ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
                    If myTask.bdPasv.Checked Then
                        ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.PASV
                    Else
                        ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
                    End If
                Catch ex As Exception
                    tmpMis.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    MsgBox("Could not login to FTP Server. Details: " & ex.Message, MsgBoxStyle.Exclamation)
                    Me.Close()
                    Return
                End Try
                alIcon = New ArrayList
                ' "Folder" takes position 0, matching image 0, which FTPFill uses for folders.
                alIcon.Add("Folder")
                lvwBrws.Visible = True

                ' Destination types allow one selection only.
                If InStr(Me.BrowseType, "Dest") = 0 Then
                    lvwBrws.MultiSelect = True
                Else
                    lvwBrws.MultiSelect = False
                End If
                tvwBrws.Visible = False

                lblAddr.Visible = True
                btnBack.Visible = True
                lblFldr.Visible = False
                txtFldr.Visible = False

                ' Starts empty, so the first listing is the server's starting folder.
                alPath = New ArrayList
                FTPFill("/")

            ElseIf Me.BrowseType Like "Local*Folder" Then
                ' Like matches any BrowseType that starts with "Local" and ends with "Folder";
                ' other local types keep the designer's visibility.
                lvwBrws.Visible = False
                tvwBrws.Visible = True
                tvwBrws.RefreshDisplay()

                lblFldr.Visible = True
                txtFldr.Visible = True
                lblAddr.Visible = False
                btnBack.Visible = False
            End If

            ' Types containing "Add" show the subfolder option and hide folder creation; all
            ' others do the reverse.
            If InStr(Me.BrowseType, "Add") <> 0 Then
                chkSub.Visible = True
                btnNew.Visible = False
            Else
                chkSub.Visible = False
                btnNew.Visible = True
            End If
        Catch ex As Exception
            tmpMis.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Me.Close()
        End Try
        tmpSR.Dispose()
        tmpDB.Dispose()
        tmpMis.Dispose()
    End Sub

    Private Sub frmBrws_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim tmpSR As New clsSR

        ' Saved under "Browse", the same key that Load restores.
        tmpSR.Save("Browse", Me)
        tmpSR.Dispose()
        ' The FTP connection goes with the form.
        If ftp IsNot Nothing Then ftp.QuitImmediately()
    End Sub
End Class
