Imports System.Threading

''' <summary>
''' Tasks saved and queued as the Task Scheduler's Run command does, and run by the program's own
''' TaskSch and TaskHndlr threads.
''' </summary>
Public Module Tasks

    Public Function NewTask(ByVal sName As String, ByVal sAct As String, ByVal ParamArray kv() As Object) As Hashtable
        Dim ht As New Hashtable From {{"txtName.Text", sName}, {"cboAct.Text", sAct}, {"cboSch.Text", "On Demand"}, {"cboPri.Text", "Normal"}}
        For i As Integer = 0 To kv.Length - 1 Step 2
            ht(kv(i)) = kv(i + 1)
        Next
        Return ht
    End Function

    ''' <summary>Saves the tasks, queues them "manually." and waits (at most 60 s) until they are handled.</summary>
    Public Sub RunOnDemand(ByVal ParamArray hts() As Hashtable)
        Dim db As New clsDB, ts As New clsTS
        For Each ht As Hashtable In hts
            Dim sName As String = ht("txtName.Text"), sQuoted As String = Replace(sName, "'", "''"), sAct As String = ht("cboAct.Text")
            ' The action summary as the task editor's Save stores it in tblTS.ItmAct.
            If sAct = "Run Executable/Open File" Then sAct = If(ht("roMeth.Text") = "Run Executable", "Run: ", "Open: ") & ht("roFile.Text")
            db.ReSer(ht, "Tsk(" & sName & ")", "Objs")
            db.RunSQL("DELETE FROM tblTS WHERE ItmNm='" & sQuoted & "'", True)
            db.RunSQL("INSERT INTO tblTS (ItmNm,ItmAct,SchTyp,NextRun,LastRun,Status) VALUES('" & sQuoted & "','" & Replace(sAct, "'", "''") & "','Run On Demand','On Demand','','')", True)
            db.RunSQL("UPDATE tblTS SET NextRun='" & ts.GetRunTime(ht, #5/10/1976#) & "', Status='Queued.' WHERE LOWER(ItmNm)='" & LCase(sQuoted) & "'", True)
            ts.AddTask(sName, sAct, "manually.", ht("chkWait.Checked"))
        Next
        If thrSch Is Nothing Then thrSch = New BGWThread(AddressOf ts.TaskSch) : thrSch.Start()
        If thrTH Is Nothing Then thrTH = New BGWThread(AddressOf ts.TaskHndlr) : thrTH.Start()
        WaitFor(Function() dtTasks.Rows.Count = 0 AndAlso thrTH Is Nothing)
    End Sub

    ''' <summary>Waits at most 60 s, pumping this thread's window messages (pop-ups are invoked onto it).</summary>
    Public Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(60)
        Do Until cond()
            If Now > until Then Throw New TimeoutException()
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(50)
        Loop
    End Sub

    Public Function TaskRow(ByVal sName As String) As DataRow
        Dim db As New clsDB
        Return CType(db.RunSQL("SELECT * FROM tblTS WHERE ItmNm='" & Replace(sName, "'", "''") & "'", False), DataTable).Rows(0)
    End Function

    Public Function LogText(ByVal sLog As String) As String
        Dim sFile As String = sDPath & "/logs/" & sLog
        Return If(File.Exists(sFile), File.ReadAllText(sFile), "")
    End Function

    ''' <summary>Options as the Options form saves them, with the SMTP server on this machine.</summary>
    Public Sub SaveMailOptions(ByVal iPort As Integer)
        Dim db As New clsDB
        db.ReSer(New Hashtable From {{"txtSMTP.Text", "127.0.0.1"}, {"txtPort.Text", CStr(iPort)}, {"txtRply.Text", "runner@example.test"}, {"chkAuth.Checked", False}, {"nudLog.Text", "512"}}, "Options", "Objs")
    End Sub

    Public Sub ClearOptions()
        Dim db As New clsDB
        db.RunSQL("DELETE FROM tblObjs WHERE ObjNm='Options'", True)
    End Sub
End Module

''' <summary>
''' Answers the program's message boxes (forms under Mono) with one result, keeping their captions;
''' any other dialog the program opens is handed once to the given handler.
''' </summary>
Public Class BoxAnswerer : Implements IDisposable
    Private ReadOnly timer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly handled As New HashSet(Of System.Windows.Forms.Form)
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal answer As System.Windows.Forms.DialogResult, Optional ByVal dialog As Action(Of System.Windows.Forms.Form) = Nothing)
        AddHandler timer.Tick, Sub()
                                   For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           If handled.Add(f) Then Seen.Add(f.Text)
                                           f.DialogResult = answer
                                           f.Close()
                                       ElseIf dialog IsNot Nothing AndAlso f.Modal AndAlso handled.Add(f) Then
                                           dialog(f)
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
