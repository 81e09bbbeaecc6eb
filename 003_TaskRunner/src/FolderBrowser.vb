Imports System.Windows.Forms.TreeNode
Imports System.Windows.Forms.TreeNodeCollection
Imports System.Windows.Forms.TreeView
Imports System.Windows.Forms.TreeViewCancelEventArgs
Imports System.Windows.Forms.TreeViewEventArgs
Imports System.IO.DirectoryInfo
Imports System.IO.Directory

Public Class FolderBrowser
    Inherits TreeView

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch: one root node per drive, each filled with its first level of
    ''' folders, then tries to reselect the folder in myTask.sLastPath. Any error is written to
    ''' ErrTrace.log and shown in a message box, so the caller never sees an exception.
    ''' </summary>
    Public Sub RefreshDisplay()
        Dim nFile As New clsMisc
        Dim oDrive As Object
        Dim oFSO As Object
        Dim sPath() As String
        Dim i As Integer
        Dim iDrvType As Integer
        Dim objNode As TreeNode
        Dim objList As TreeNodeCollection

        Try
            Nodes.Clear

            ' The late-bound FileSystemObject provides the Drives collection and each drive's
            ' DriveLetter, DriveType, ShareName and VolumeName.
            oFSO = CreateObject("Scripting.FileSystemObject", "")

            For Each oDrive In oFSO.Drives
                Dim driveName As String = oDrive.driveletter

                If (LCase(driveName) = "a") Or (LCase(driveName) = "b") Then
                    'SKIP THE AB::)
                    'I'm not sure by I'm getting AB errors on some systems. Maybe the system hangs at that point? Who cares.

                Else
                    iDrvType = oDrive.DriveType
                    Select Case iDrvType
                        ' Drive types other than 1, 2 and 3 fall to Case Else and get no node at
                        ' all.
                        Case 1, 2, 3
                            'Removable, fixed and network drives
                            Dim MyTreeNode As TreeNode

                            If (oDrive.ShareName IsNot Nothing) And iDrvType = 3 Then
                                Dim share As String = oDrive.ShareName.TrimStart("\")
                                ' Builds the label from the UNC share. For example,
                                ' "\\server\data" with letter Z becomes "server\data" after
                                ' TrimStart; InStrRev gives 7, Substring(7) is "data" and
                                ' Substring(0, 6) is "server", so the text is "data on server
                                ' (Z:)".
                                MyTreeNode = New TreeNode(share.Substring(InStrRev(share, "\")) & " on " & share.Substring(0, InStrRev(share, "\") - 1) & " (" & driveName & ":)")
                                Nodes.Add(MyTreeNode)
                                Fill(MyTreeNode)
                            Else
                                Try
                                    ' Reading VolumeName can throw for a drive that cannot be
                                    ' read, which the Catch below turns into a "Not Accessible"
                                    ' node.
                                    Dim dLabel As String = oDrive.VolumeName
                                    If Not dLabel = "" Then
                                        MyTreeNode = New TreeNode(dLabel & " (" & driveName & ":)")
                                    Else
                                        MyTreeNode = New TreeNode("(" & driveName & ":)")
                                    End If

                                    Nodes.Add(MyTreeNode)
                                    Fill(MyTreeNode)
                                Catch
                                    ' This node is never passed to Fill, so it has no children and
                                    ' cannot be expanded.
                                    MyTreeNode = New TreeNode("Not Accessible" & " (" & driveName & ":)")
                                    Nodes.Add(MyTreeNode)
                                End Try
                            End If
                        Case Else

                    End Select

                End If

            Next

            'Attempt to set the scroll position to the last one. You should get the last path in the scenario that's active => They hit the size button...
            'Just get it DAMMIT

            Try
                ' Walks the saved path one segment at a time, matching each segment against the
                ' children of the node selected at the previous level. For example,
                ' "C:\Windows\System32\" is trimmed and split into "C:", "Windows" and "System32".
                If myTask.sLastPath IsNot Nothing Then
                    sPath = Split(myTask.sLastPath.TrimEnd("\"), "\")
                    For i = 0 To UBound(sPath)
                        'Just skip the empty item (only for a root drive)
                        If sPath(i) = "" Then Throw New Exception

                        If i = 0 Then
                            objList = Nodes
                        Else
                            ' Depends on SelectedNode having been set by the match in the previous
                            ' pass.
                            objList = SelectedNode.Nodes
                        End If

                        For Each objNode In objList
                            If objNode.Text = sPath(i) Then
                                SelectedNode = objNode
                                ' Expanding runs OnBeforeExpand, which loads the real subfolders,
                                ' so the next segment has children to match against.
                                SelectedNode.Expand()
                                Exit For
                            End If
                        Next

                    Next
                Else
                    'Select the first in the collection of nodes (just to show a priror selection)
                    SelectedNode = Nodes.Item(0)
                    Nodes.Item(0).Expand()
                End If
                
            Catch ex As Exception
                ' If no drive node was added, Item(0) throws here and the outer handler logs it.
                SelectedNode = Nodes.Item(0)
                Nodes.Item(0).Expand()
            End Try

        Catch ex As Exception
            nFile.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        oFSO = Nothing
        oDrive = Nothing
        objNode = Nothing
        objList = Nothing
        nFile.Dispose()

    End Sub

    ''' <summary>
    ''' Adds one child per subfolder of the folder that nDir stands for, each with a "*" placeholder
    ''' child. Errors are logged and shown, and the node is left with whatever was added before the
    ''' failure.
    ''' </summary>
    Private Sub Fill(ByVal nDir As TreeNode)
        Dim nFile As New clsMisc
        Dim myDir As System.IO.DirectoryInfo
        Dim di As System.IO.DirectoryInfo
        Dim tn As TreeNode
        Dim dString As String
        Dim oDir As TreeNode
        Dim dArr As Array

        'Get the directory
        Try
            oDir = nDir
            Do While True
                If oDir.Parent Is Nothing Then
                    ' The root text always ends in "(X:)", so the last three characters are "X:)"
                    ' and the first of them is the drive letter. For "Data" under "Win (C:)",
                    ' dString is "Data\" after the first pass and then "C:\Data\".
                    dString = Microsoft.VisualBasic.Right(oDir.Text, 3).Substring(0, 1) & ":\" & dString
                    Exit Do
                Else
                    dString = oDir.Text & "\" & dString
                    oDir = oDir.Parent
                End If
            Loop
            'Start reading the directories info

            di = New IO.DirectoryInfo(dString)
            dArr = di.GetDirectories
            ' Sorts the folders with clsDirSrt before they are added, so the children appear in
            ' the order that comparer gives.
            Array.Sort(dArr, New clsDirSrt)
            For Each myDir In dArr
                tn = New TreeNode(myDir.Name)
                tn.ImageIndex = 1
                nDir.Nodes.Add(tn)
                ' The "*" dummy child makes the node show an expand sign without reading its
                ' subfolders yet.
                tn.Nodes.Add("*")
            Next
        Catch ex As Exception
            nFile.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        di = Nothing
        myDir = Nothing
        oDir = Nothing
        tn = Nothing
        nFile.Dispose()
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        Dim nFile As New clsMisc

        Try
            MyBase.OnBeforeExpand(e)
            ' A first child with the text "*" marks a node whose folders have not been loaded.
            ' Clearing it and calling Fill loads them once, and later expands skip the reload.
            If e.Node.Nodes(0).Text = "*" Then
                e.Node.Nodes.Clear()
                Me.Fill(e.Node)
            End If
        Catch ex As Exception
            nFile.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        nFile.Dispose()
    End Sub

    ''' <summary>
    ''' Turns the selected node's chain of labels back into a folder path and writes it to
    ''' myTask.myBrws.txtFldr. A drive root gives "C:\", and deeper nodes give, for example,
    ''' "C:\Windows\System32" with no trailing separator, unlike the path that Fill builds.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        Dim oNode As TreeNode = SelectedNode
        Dim cDir As String

        Do While True
            If oNode.Parent Is Nothing Then
                cDir = Microsoft.VisualBasic.Right(oNode.Text, 3).Substring(0, 1) & ":\" & cDir
                Exit Do
            Else
                If cDir Is Nothing Then
                    cDir = oNode.Text
                Else
                    cDir = oNode.Text & "\" & cDir
                End If
                oNode = oNode.Parent
            End If
        Loop

        myTask.myBrws.txtFldr.Text = cDir

        cDir = Nothing
        oNode = Nothing
        MyBase.OnAfterSelect(e)
    End Sub
End Class

Public Class clsDirSrt
    Implements System.Collections.IComparer
    'Custom Class

    Public Overridable Function Compare(ByVal d1 As Object, ByVal d2 As Object) As Integer Implements System.Collections.IComparer.Compare
        ' The compare is late-bound on the DirectoryInfo items from GetDirectories. They share one
        ' parent, so ordering by FullName amounts to ordering by name under String.Compare's
        ' culture-sensitive, case-sensitive rules.
        Return String.Compare(d1.FullName, d2.FullName)
    End Function

End Class
