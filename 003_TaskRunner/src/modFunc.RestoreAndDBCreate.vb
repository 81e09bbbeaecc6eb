' Restores a form's saved control values and sets up and opens the SQLite database. Restore gets a
' Hashtable stored under a name through clsDB.DeSer. GetControls flattens the form's control tree,
' and Restore writes values back by keys made from the control name plus a property suffix, then
' restores the window position and refreshes mySch or myEml. DBCreate creates any missing tables,
' drops tblTasks if present and rebuilds the in-memory dtTasks. DBOpen keeps one SQLiteConnection
' per thread in the shared con dictionary, under a lock on the clsDB type.
Option Explicit On

Imports System.Threading
Imports System.Data.SQLite

Partial Module modFunc

    Partial Class clsSR : Implements IDisposable

        ''' <summary>
        ''' Each saved value is looked up by a key such as "txtUser.Text" or "lvwLog.Items". A
        ''' missing key leaves that control as it is, so a partially saved table only partially
        ''' restores the form.
        ''' </summary>
        Public Sub Restore(ByVal sName As String, ByVal fForm As Form)
            Dim db As New clsDB
            Dim logs As New clsMisc
            Dim cls As New clsCryp
            Dim htObjs As Hashtable
            Dim arr As New ArrayList, wCtl, Obj As Object
            Try
                'retrieve our objects
                htObjs = CType(db.DeSer(sName, "Objs"), Hashtable)
                If htObjs IsNot Nothing Then
                    'get all top-level and no-child controls
                    GetControls(fForm.Controls, arr)
                    'loop while there are controls
                    For Each wCtl In arr
                        'return the values of all the textboxes, checkboxes, radiobuttons, datetimepickers, and passwords
                        If TypeOf (wCtl) Is TextBox Then
                            ' wCtl is declared Object, so every property access in this loop is
                            ' late-bound and resolved at run time.
                            If htObjs(wCtl.Name & ".Text") IsNot Nothing Then
                                ' Text boxes whose names end in "Pass" (for example "txtPass")
                                ' were stored encrypted, so their text goes through
                                ' clsCryp.Decrypt before display.
                                If Right(CStr(wCtl.Name), 4) = "Pass" Then
                                    wCtl.Text = cls.Decrypt(htObjs(wCtl.Name & ".Text"))
                                Else
                                    wCtl.Text = htObjs(wCtl.Name & ".Text")
                                End If
                            End If
                        ElseIf TypeOf (wCtl) Is CheckBox Then
                            If htObjs(wCtl.Name & ".Checked") IsNot Nothing Then wCtl.Checked = htObjs(wCtl.Name & ".Checked")
                        ElseIf TypeOf (wCtl) Is RadioButton Then
                            If htObjs(wCtl.Name & ".Checked") IsNot Nothing Then wCtl.Checked = htObjs(wCtl.Name & ".Checked")
                        ElseIf TypeOf (wCtl) Is DateTimePicker Then
                            If htObjs(wCtl.Name & ".Value") IsNot Nothing Then wCtl.Value = htObjs(wCtl.Name & ".Value")
                        ElseIf TypeOf (wCtl) Is NumericUpDown Then
                            If htObjs(wCtl.Name & ".Text") IsNot Nothing Then wCtl.Text = htObjs(wCtl.Name & ".Text")
                            'return values of any comboboxes/listboxes
                        ElseIf TypeOf (wCtl) Is ComboBox Then
                            If htObjs(wCtl.Name & ".Items") IsNot Nothing Then
                                ' Saved items are reloaded only into cboSrch on frmSrch. Every
                                ' other combo box keeps its existing list and only gets its Text
                                ' back.
                                If fForm.Name = "frmSrch" And wCtl.Name = "cboSrch" Then
                                    wCtl.Items.Clear()
                                    wCtl.Items.AddRange(htObjs(wCtl.Name & ".Items").ToArray)
                                End If
                            End If
                            If htObjs(wCtl.Name & ".Text") IsNot Nothing Then wCtl.Text = htObjs(wCtl.Name & ".Text")
                        ElseIf TypeOf (wCtl) Is ListBox Then
                            If htObjs(wCtl.Name & ".Items") IsNot Nothing Then
                                ' BeginUpdate and EndUpdate stop the list from repainting once per
                                ' item during the clear-and-refill.
                                wCtl.BeginUpdate()
                                wCtl.Items.Clear()
                                wCtl.Items.AddRange(htObjs(wCtl.Name & ".Items").ToArray)
                                wCtl.EndUpdate()
                            End If
                            'return the values of any listview items
                        ElseIf TypeOf (wCtl) Is ListView Then
                            ' Items in these three list views are never restored from the
                            ' hashtable, though their column widths and sort order below still
                            ' are.
                            If wCtl.Name <> "lvwSch" And wCtl.Name <> "lvwEml" And wCtl.Name <> "lvwBrws" Then
                                If htObjs(wCtl.Name & ".Items") IsNot Nothing Then
                                    wCtl.BeginUpdate()
                                    wCtl.Items.Clear()
                                    ' ListView.Items.AddRange takes a ListViewItem array, so the
                                    ' stored list is converted with an explicit element type.
                                    wCtl.Items.AddRange(htObjs(wCtl.Name & ".Items").ToArray(GetType(ListViewItem)))
                                    wCtl.EndUpdate()
                                End If
                            End If
                            'restore the previous column widths
                            For Each Obj In wCtl.Columns
                                ' The width key includes the column header text, so renaming a
                                ' header leaves its saved width under the old key. A column with
                                ' no saved width keeps its own.
                                If htObjs(wCtl.Name & "." & Obj.Text & ".Width") IsNot Nothing Then Obj.Width = htObjs(wCtl.Name & "." & Obj.Text & ".Width")
                            Next
                            'restore the previous sort order
                            If htObjs(wCtl.Name & ".ListViewItemSorter") IsNot Nothing Then wCtl.ListViewItemSorter = htObjs(wCtl.Name & ".ListViewItemSorter")
                        End If
                    Next
                    'return the window position
                    If htObjs.Item(fForm.Name & ".Top") IsNot Nothing Then
                        ' Manual start position is required, or the form's start-position setting
                        ' would override the Top and Left assigned here when it is shown.
                        fForm.StartPosition = FormStartPosition.Manual
                        fForm.Top = CType(htObjs.Item(fForm.Name & ".Top"), Integer)
                        ' Only the Top key is checked. If Left is missing, CType of Nothing to
                        ' Integer yields 0 and the form lands at the left screen edge.
                        fForm.Left = CType(htObjs.Item(fForm.Name & ".Left"), Integer)
                        ' Only these three forms get their saved size back; all others keep their
                        ' designed size.
                        If fForm.Name = "frmSch" Or fForm.Name = "frmEml" Or fForm.Name = "frmBrws" Then
                            fForm.Width = CType(htObjs.Item(fForm.Name & ".Width"), Integer)
                            fForm.Height = CType(htObjs.Item(fForm.Name & ".Height"), Integer)
                        End If
                    End If
                End If

                If sName = "TS" Then
                    If mySch IsNot Nothing Then mySch.ItemRefresh(Nothing)
                ElseIf sName = "EM" Then
                    If myEml IsNot Nothing Then myEml.ItemRefresh(Nothing)
                End If
            Catch ex As Exception
                ' The full trace goes to the log, and the caller gets a friendlier message. The
                ' disposals after the Try block run only when no exception escapes.
                logs.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                Throw New Exception("An error occured and your settings may not be fully restored." & vbNewLine & vbNewLine & "Details: " & ex.Message, ex.InnerException)
            End Try
            arr = Nothing
            wCtl = Nothing : Obj = Nothing
            htObjs = Nothing

            db.Dispose() : logs.Dispose() : cls.Dispose()
        End Sub

        ''' <summary>
        ''' Recursively collects leaf controls. A control with children is descended into and not
        ''' added itself, so a Panel holding a TextBox and a Label contributes only the TextBox.
        ''' NumericUpDown has internal child controls, so it is forced to count as a leaf. Labels
        ''' and ToolBars are skipped.
        ''' </summary>
        Private Sub GetControls(ByVal Ctls As Control.ControlCollection, ByRef arr As ArrayList)
            For Each ctl As Control In Ctls
                If ctl.HasChildren And Not TypeOf (ctl) Is NumericUpDown Then
                    GetControls(ctl.Controls, arr)
                ElseIf Not TypeOf (ctl) Is Label And Not TypeOf (ctl) Is ToolBar Then
                    arr.Add(ctl)
                End If
            Next
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean
        ''' <summary>
        ''' The class holds no unmanaged resources, so disposing only sets the flag.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    Partial Class clsDB : Implements IDisposable

        Private disposedValue As Boolean = False

        Public Sub DBCreate()
            Dim db As New clsDB, logs As New clsMisc
            Dim dtExists As DataTable
            Dim dca() As DataColumn
            Try
                dtExists = CType(RunSQL("SELECT name FROM sqlite_master WHERE type='table'", False), DataTable)
                ' If the query returns nothing, an empty table with a name column makes every
                ' Compute count below 0, so every table is created.
                If dtExists Is Nothing Then dtExists = New DataTable : dtExists.Columns.Add("name")

                If dtExists.Compute("Count(name)", "name='tblObjs'") = 0 Then db.RunSQL("CREATE TABLE tblObjs (ObjNm TEXT,ObjDat BINARY,CONSTRAINT [Primary Key] PRIMARY KEY ([ObjNm]))", True)
                If dtExists.Compute("Count(name)", "name='tblEmls'") = 0 Then db.RunSQL("CREATE TABLE tblEmls (EmlNm TEXT,IDs BINARY,CONSTRAINT [Primary Key] PRIMARY KEY ([EmlNm]))", True)
                If dtExists.Compute("Count(name)", "name='tblTS'") = 0 Then db.RunSQL("CREATE TABLE tblTS (ItmNm TEXT,ItmAct TEXT,SchTyp TEXT,NextRun TEXT,LastRun TEXT,Status TEXT,CONSTRAINT [Primary Key] PRIMARY KEY ([ItmNm]))", True)
                If dtExists.Compute("Count(name)", "name='tblEM'") = 0 Then db.RunSQL("CREATE TABLE tblEM (ItmNm TEXT,Display TEXT,ActTyp TEXT,ActNew TEXT,ActImg TEXT,CONSTRAINT [Primary Key] PRIMARY KEY ([ItmNm]))", True)
                If dtExists.Compute("Count(name)", "name='tblVars'") = 0 Then
                    db.RunSQL("CREATE TABLE tblVars (VarNm TEXT,VarVal TEXT,CONSTRAINT [Primary Key] PRIMARY KEY ([VarNm]))", True)
                    ' The version row is written only when tblVars is first created, so an
                    ' existing database keeps its stored value.
                    db.RunSQL("INSERT INTO tblVars (VarNm, VarVal) VALUES ('TRVer','3.3.1033')", True)
                End If
                ' An existing tblTasks is dropped on each start; the task list is rebuilt in
                ' memory as dtTasks.
                If dtExists.Compute("Count(name)", "name='tblTasks'") <> 0 Then db.RunSQL("DROP TABLE tblTasks", True)
                'insert the data table
                dtTasks = New DataTable
                With dtTasks.Columns
                    dca = {New DataColumn("TskNm", GetType(String)), New DataColumn("TskAct", GetType(String)), New DataColumn("TskDtl", GetType(String)), New DataColumn("Status", GetType(String)), New DataColumn("Thread", GetType(Integer)), _
                           New DataColumn("Display", GetType(String)), New DataColumn("Error", GetType(String)), New DataColumn("RunType", GetType(String)), New DataColumn("Started", GetType(String)), New DataColumn("OverSent", GetType(Boolean)), New DataColumn("Wait", GetType(Boolean))}
                    .AddRange(dca)
                End With
                With dtTasks.Columns("TskNm")
                    ' TskNm is the task key. Adding a row with a null or duplicate name raises a
                    ' constraint exception on dtTasks.
                    .AllowDBNull = False : .Unique = True
                End With
            Catch ex As Exception
                logs.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                ' A file-in-use message means another instance has the database open. Both
                ' branches then end the process, because the application cannot run without its
                ' database.
                If LCase(ex.Message) Like "*the process cannot access the file because it is being used by another process*" Then
                    MsgBox("An instance of this TaskRunner is already running.", MsgBoxStyle.Information)
                Else
                    MsgBox("Could not create application database. TaskRunner must now quit." & vbNewLine & vbNewLine & "Details: " & ex.Message, MsgBoxStyle.Critical)
                End If
                End
            End Try
            ' Reached only on success, since the Catch block ends the process.
            db.Dispose() : db = Nothing
            logs.Dispose() : logs = Nothing
        End Sub

        ''' <summary>
        ''' The lock is taken on the type, not an instance, so opens from all clsDB objects and
        ''' threads are serialized. Each thread gets its own connection keyed by its hash code, and
        ''' that connection is reused on later calls.
        ''' </summary>
        Public Sub DBOpen()
            Dim logs As clsMisc, bCmpct As Boolean
            Dim hc As Integer
            SyncLock GetType(clsDB)
                logs = New clsMisc
                hc = Thread.CurrentThread.GetHashCode
OpenCon:
                Try
                    If con.ContainsKey(hc) = False Then con.Add(hc, New SQLiteConnection("Data Source=" & sDPath & "\TRunner.db"))
                    ' An existing but closed connection for this thread is reopened rather than
                    ' replaced.
                    If con(hc).State <> ConnectionState.Open Then con(hc).Open()
                Catch ts As ThreadAbortException
                Catch ex As Exception
                    ' An open failure whose message mentions packing the database triggers one
                    ' VACUUM and a retry from OpenCon. bCmpct stops a second attempt, so a repeat
                    ' failure falls through to logging. If the VACUUM itself fails, the user is
                    ' told and the process ends.
                    If LCase(ex.Message) Like "*pack database*" And bCmpct = False Then
                        Try
                            RunSQL("VACUUM", True)
                            bCmpct = True
                            GoTo OpenCon
                        Catch ex0 As Exception
                            logs.LogHndlr("ErrTrace.log", ex0.Message & vbNewLine & ex0.StackTrace)
                            MsgBox("Could not connect to application database. The file may be missing or corrupted.", MsgBoxStyle.Critical)
                            End
                        End Try
                    End If
                    ' Any other failure is only logged, and DBOpen returns without an open
                    ' connection for this thread.
                    logs.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                End Try
                logs.Dispose() : logs = Nothing
            End SyncLock
        End Sub

    End Class

End Module
