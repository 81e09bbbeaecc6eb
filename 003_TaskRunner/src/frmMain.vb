' Hides itself at load and runs the program's background work: the Load handler starts worker
' threads for startup checks, email and version checks, runs one scheduler pass and registers
' Ctrl-based global hot keys from the saved "Options" table. Timers repeat the work on a cycle:
' copying the database to a backup, starting shutdown-time and screensaver-idle tasks, launching
' email checks, checking versions and emailing when a running task passes its time limit. WndProc
' sends WM_HOTKEY ids 0, 1 and 2 to the three menu windows and refuses a session end while dtTasks
' has rows or an active shutdown-type task exists. Notifications are built on the UI thread
' through Invoke. TRExit closes every window, then either ends the process or asks WMI to shut the
' machine down.
Imports System.Management
Imports System.Data.SQLite
Imports System.ServiceProcess
Imports TaskRunner.VbPowerPack
Imports System.IO

Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Menu Handler "

    ''' <summary>
    ''' Runs on a tray double-click and opens the window named by cboDflt.Text in the saved options.
    ''' With no saved options it opens the task scheduler. A missing or unrecognised value opens
    ''' nothing. Errors are caught, so the Dispose calls below the Try always run.
    ''' </summary>
    Private Sub DfltApp(ByVal sender As Object, ByVal e As System.EventArgs) Handles nicMain.DoubleClick

        Dim objDB As New clsDB
        Dim objMsc As New clsMisc

        Try
            Dim oSets As Hashtable = CType(objDB.DeSer("Options", "Objs"), Hashtable)

            If oSets Is Nothing Then   'no files found
                MenuSch()
            Else
                If oSets("cboDflt.Text") = "Task Scheduler" Then
                    MenuSch()
                ElseIf oSets("cboDflt.Text") = "Email Monitor" Then
                    MenuEMon()
                ElseIf oSets("cboDflt.Text") = "Web Search" Then
                    MenuSrch()
                End If
            End If
            oSets = Nothing
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        objDB.Dispose()
        objMsc.Dispose()

    End Sub

    Private Sub mnuTS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTS.Click
        MenuSch()
    End Sub
    Private Sub mnuEM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEM.Click
        MenuEMon()
    End Sub
    Private Sub mnuWS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWS.Click
        MenuSrch()
    End Sub
    Private Sub mnuOpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpt.Click
        MenuOpt("")
    End Sub
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        MenuExit(-1)
    End Sub

#End Region

#Region " Hot Keys Handlers "

    ''' <summary>
    ''' The values match the Win32 RegisterHotKey modifier bits. RegHotKeys only uses Control, so
    ''' every hot key is Ctrl plus one key.
    ''' </summary>
    Private Enum HotKeyModifiers
        None = 0
        Alt = 1
        Control = 2
        Shift = 4
        Windows = 8
    End Enum

    ''' <summary>
    ''' Each flag is True only after its RegisterHotKey call succeeds. UnRegHotKey reads them
    ''' through myMain, so it releases only the ids that that instance registered.
    ''' </summary>
    Public hkT As Boolean = False
    Public hkE As Boolean = False
    Public hkW As Boolean = False
    Private Declare Function RegisterHotKey Lib "user32" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
    Private Declare Function UnregisterHotKey Lib "user32" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean

    ''' <summary>
    ''' The id is the second argument given to RegisterHotKey and comes back in WParam of WM_HOTKEY:
    ''' 0 is the scheduler, 1 the email monitor and 2 web search.
    ''' </summary>
    Private Sub hotKeyPressed(ByVal id As Integer)

        Select Case id
            Case 0
                MenuSch()
            Case 1
                MenuEMon()
            Case 2
                MenuSrch()
        End Select

    End Sub

    Public Sub UnRegHotKey()

        If myMain.hkT = True Then UnregisterHotKey(Me.Handle, 0)
        If myMain.hkE = True Then UnregisterHotKey(Me.Handle, 1)
        If myMain.hkW = True Then UnregisterHotKey(Me.Handle, 2)

    End Sub

    ''' <summary>
    ''' frmMain_Load passes the options it just loaded; other callers can omit the table and the
    ''' options are read again. If no table is stored, or a key name is missing, the keys default to
    ''' T, E and W. For example, cboTSKey.Text "Q" parses to Keys.Q and is registered as Ctrl+Q
    ''' under id 0.
    ''' </summary>
    Public Sub RegHotKeys(Optional ByVal ht As Hashtable = Nothing)

        Dim sHK As String
        Dim mdfr As HotKeyModifiers

        Dim objDB As New clsDB
        Dim objMsc As New clsMisc

        Try
            If ht Is Nothing Then ht = CType(objDB.DeSer("Options", "Objs"), Hashtable)

            If Not ht Is Nothing Then
                ' The Nothing test comes first so a missing chkKey entry counts as enabled. Only a
                ' stored False jumps to LAbort and skips every registration.
                If Not ht("chkKey.Checked") Is Nothing AndAlso Not ht("chkKey.Checked") Then GoTo LAbort
            End If

            mdfr = HotKeyModifiers.Control

            If ht Is Nothing Then sHK = "T"
            If Not ht Is Nothing Then
                If ht("cboTSKey.Text") Is Nothing Then sHK = "T" Else sHK = ht("cboTSKey.Text")
            End If
            ' Enum.Parse throws for text that is not a Keys name. The Catch then logs the error
            ' and the remaining keys are not attempted.
            hkT = RegisterHotKey(Me.Handle, 0, mdfr, System.Enum.Parse(GetType(Keys), sHK))

            ' A failed registration only shows a warning; the next hot key is still tried.
            If hkT = False Then MsgBox("Unable to set HotKey for Task Scheduler. Another program is already using that shortcut.", MsgBoxStyle.Exclamation)

            If ht Is Nothing Then sHK = "E"
            If Not ht Is Nothing Then
                If ht("cboEMKey.Text") Is Nothing Then sHK = "E" Else sHK = ht("cboEMKey.Text")
            End If
            hkE = RegisterHotKey(Me.Handle, 1, mdfr, System.Enum.Parse(GetType(Keys), sHK))

            If hkE = False Then MsgBox("Unable to set HotKey for Email Monitor. Another program is already using that shortcut.", MsgBoxStyle.Exclamation)

            If ht Is Nothing Then sHK = "W"
            If Not ht Is Nothing Then
                If ht("cboWSKey.Text") Is Nothing Then sHK = "W" Else sHK = ht("cboWSKey.Text")
            End If
            hkW = RegisterHotKey(Me.Handle, 2, mdfr, System.Enum.Parse(GetType(Keys), sHK))

            If hkW = False Then MsgBox("Unable to set HotKey for Web Search. Another program is already using that shortcut.", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)

        End Try

' Both the abort jump and the normal path end here, so the helper objects are disposed either way.
LAbort:
        ht = Nothing
        objDB.Dispose()
        objMsc.Dispose()

    End Sub

#End Region

#Region " Notifiers "

    ''' <summary>
    ''' Holds the latest notification window. WithEvents makes ntfy_LinkClicked follow whichever
    ''' window was assigned last.
    ''' </summary>
    Public WithEvents ntfy As TaskRunner.VbPowerPack.NotificationWindow

    Private Delegate Sub NtfyDel(ByVal sText As String, ByVal sTag As String)

    ''' <summary>
    ''' Invoke blocks the calling worker thread until NtfySub has run on the UI thread. The array
    ''' supplies sText and sTag in that order.
    ''' </summary>
    Public Sub ShowNtfy(ByVal sText As String, ByVal sTag As String)
        Me.Invoke(New NtfyDel(AddressOf NtfySub), New String() {sText, sTag})
    End Sub

    Private Sub NtfySub(ByVal sText As String, ByVal sTag As String)

        Dim objIcn As Bitmap = Nothing

        ' Any failure while building the notification is swallowed without logging, so nothing is
        ' shown.
        Try
            ' Loads the embedded resource runner24.ico from the namespace of myMain's type.
            objIcn = New Bitmap(myMain.GetType, "runner24.ico")

            ' The previous notification is released when the next one is made, not while it is
            ' still shown.
            If ntfy IsNot Nothing Then ntfy.Dispose()
            ntfy = New NotificationWindow
            With ntfy
                .Blend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.Color.FromArgb(CType(166, Byte), CType(202, Byte), CType(240, Byte)), System.Drawing.Color.White)
                .Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                .ForeColor = System.Drawing.SystemColors.ControlText
                .ShowStyle = VbPowerPack.NotificationShowStyle.Fade
                ' GetThumbnailImage makes a separate 24x24 image, so objIcn can be disposed below
                ' while the window keeps its corner image.
                .CornerImage = objIcn.GetThumbnailImage(24, 24, Nothing, IntPtr.Zero)
                .TextIsHyperLink = True
                .Notify(vbNewLine & sText, 5000, sTag)
            End With
        Catch
        End Try

        If Not objIcn Is Nothing Then objIcn.Dispose()

    End Sub

    Private Sub ntfy_LinkClicked(ByVal sender As Object, ByVal sTag As String) Handles ntfy.LinkClicked
        NtfyClick(sTag)
    End Sub

    ''' <summary>
    ''' Routes a clicked notification by its tag: the task failure and completion tags open
    ''' TskSch.log under sDPath, the reminder tag does nothing, and any other tag goes to
    ''' clsEM.ReadEml.
    ''' </summary>
    Public Sub NtfyClick(ByVal sTag As String)

        Dim objEml As New clsEM
        Dim objMsc As New clsMisc

        Try
            If sTag = "TRTskFailPop" Or sTag = "TRTskCpltPop" Then
                objMsc.OpenBrowser(sDPath & "\logs\TskSch.log")
            ElseIf sTag = "TRTskRmndPop" Then
                'do nothing
            Else
                objEml.ReadEml(sTag)
            End If
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        objEml.Dispose()
        objMsc.Dispose()
    End Sub

#End Region

#Region " Timers "

    ''' <summary>
    ''' Time the screensaver was first seen running. The idle delays are counted from it.
    ''' </summary>
    Private dSS As DateTime

    ''' <summary>
    ''' Overwrites TRBak.db with a copy of TRunner.db on each tick. A failed copy is written to both
    ''' logs and skipped, and memory cleanup still runs.
    ''' </summary>
    Private Sub timBak_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timBak.Tick

        Dim objMsc As New clsMisc

        Try
            File.Copy(sDPath & "\TRunner.db", sDPath & "\TRBak.db", True)
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("TRErr.log", "Error occured while trying to backup the database. Details: " & ex.Message)
        End Try

        objMsc.MemCleanup()
        objMsc.Dispose()

    End Sub

    ''' <summary>
    ''' Each tick makes three passes: it starts tasks whose NextRun text equals now, then
    ''' screensaver-idle tasks whose delay has elapsed, then starts the scheduler and handler
    ''' threads if dtTasks has rows.
    ''' </summary>
    Private Sub timSch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timSch.Tick

        Dim bSS As Boolean
        Dim objTS As New clsTS
        Dim objDB As New clsDB
        Dim objMsc As New clsMisc

        Dim dTab As DataTable
        Dim ht As Hashtable
        Dim iCtr, iCnt As Integer
        Dim sRT, sSS As String

        Try
            'handle shutdown tasks that are thrown off due to sleep
            dTab = CType(objDB.RunSQL("SELECT * FROM tblTS WHERE NextRun='" & Format(Now, sTFmt & " " & sDFmt) & "'", False), DataTable)

            ' Rows match only while the current time, formatted with sTFmt then sDFmt, equals
            ' their stored NextRun text.
            If Not dTab Is Nothing Then
                For iCtr = 0 To dTab.Rows.Count - 1
                    ' Column 0 is the task name. It keys the "Tsk(name)" settings and the ItmNm
                    ' update. Column 1 goes to AddTask unchanged.
                    If objTS.TaskExists(dTab.Rows(iCtr)(0)) = False Then    'unless shutdown task is already running
                        ht = CType(objDB.DeSer("Tsk(" & dTab.Rows(iCtr)(0) & ")", "Objs"), Hashtable)
                        ' A new NextRun is written before AddTask, so a later tick within the same
                        ' formatted time no longer matches this row.
                        sRT = objTS.GetRunTime(ht, #5/10/1976#)
                        ' Apostrophes are doubled so the name stays inside the SQL literal. Both
                        ' sides are lower-cased so the match ignores case.
                        objDB.RunSQL("UPDATE tblTS SET NextRun='" & sRT & "', Status='Queued.' WHERE LOWER(ItmNm)='" & Replace(LCase(dTab.Rows(iCtr)(0)), "'", "''") & "'", True)

                        objTS.AddTask(dTab.Rows(iCtr)(0), dTab.Rows(iCtr)(1), "by TaskRunner.", ht("chkWait.Checked"))    'create a new thread for the shutdown task

                        ' The scheduler window is refreshed only when it is open.
                        If Not mySch Is Nothing Then mySch.ItemRefresh(dTab.Rows(iCtr)(0))
                    End If
                Next
            End If

            'handle idle screensaver tasks when screensaver kicks in
            dTab = CType(objDB.RunSQL("SELECT * FROM tblTS WHERE NextRun Like 'SS idle for%'", False), DataTable)

            If Not dTab Is Nothing Then
                ' Where user32 is not to be had, the screensaver counts as not running.
                Try
                    ' SystemParametersInfo writes the screensaver-running state through the ByRef
                    ' Integer, which is copied back into bSS.
                    SystemParametersInfo(SPI_SCREENSAVERRUNNING, 0, bSS, 0)
                Catch
                End Try

                If bSS Then
                    ' Set only on the first tick the screensaver is seen, so every idle row
                    ' measures from the same start.
                    If dSS = Date.MinValue Then dSS = Now
                    For iCnt = 0 To dTab.Rows.Count - 1
                        ' Column 3 holds text such as "SS idle for 15 min.". Mid from 13 skips the
                        ' 12-character prefix to give "15 min.", and the next line cuts before "
                        ' min." to leave "15".
                        sSS = Mid(dTab.Rows(iCnt)(3), 13)
                        sSS = Mid(sSS, 1, InStr(sSS, " min.") - 1)

                        ' Fires when dSS plus N minutes formats the same as now, and column 4 does
                        ' not already hold now's text. For example, a screensaver started at 10:00
                        ' with N=15 triggers in the tick whose formatted time equals 10:15. The
                        ' column 4 test keeps a second tick in the same span from firing again.
                        If Format(DateAdd(DateInterval.Minute, CInt(sSS), dSS), sTFmt & " " & sDFmt) = Format(Now, sTFmt & " " & sDFmt) And Not Format(Now, sTFmt & " " & sDFmt) = dTab.Rows(iCnt)(4) Then
                            If objTS.TaskExists(dTab.Rows(iCnt)(0)) = False Then    'unless idle screensaver task is already running
                                ht = CType(objDB.DeSer("Tsk(" & dTab.Rows(iCnt)(0) & ")", "Objs"), Hashtable)
                                sRT = objTS.GetRunTime(ht, #5/10/1976#)
                                objDB.RunSQL("UPDATE tblTS SET NextRun='" & sRT & "', Status='Queued.' WHERE LOWER(ItmNm)='" & Replace(LCase(dTab.Rows(iCnt)(0)), "'", "''") & "'", True)

                                objTS.AddTask(dTab.Rows(iCnt)(0), dTab.Rows(iCnt)(1), "by TaskRunner.", ht("chkWait.Checked"))  'create a new thread for the idle screensaver task

                                If Not mySch Is Nothing Then mySch.ItemRefresh(dTab.Rows(iCnt)(0))
                            End If
                        End If
                    Next
                Else
                    ' Nothing is Date.MinValue for a DateTime, so the next screensaver start sets
                    ' dSS afresh.
                    dSS = Nothing
                End If
            End If

            ' Each thread starts only while its field is Nothing, so this timer never starts a
            ' second one beside a running one.
            If dtTasks.Rows.Count > 0 Then
                If thrSch Is Nothing Then
                    thrSch = New BGWThread(New BGWThread.MethodDel(AddressOf objTS.TaskSch))
                    thrSch.Start()
                End If
                If thrTH Is Nothing Then
                    thrTH = New BGWThread(New BGWThread.MethodDel(AddressOf objTS.TaskHndlr))
                    thrTH.Start()
                End If
            End If

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("TRErr.log", "TaskRunner Scheduler Error Occured. Details: " & ex.Message)
        End Try

        dTab = Nothing
        ht = Nothing
        sRT = Nothing
        objTS.Dispose()
        objDB.Dispose()
        objMsc.Dispose()

    End Sub

    ''' <summary>
    ''' Starts an email check only when thrEml is Nothing, so ticks never stack checks.
    ''' </summary>
    Private Sub timEml_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timEml.Tick

        Dim objEml As New clsEM
        Dim objMsc As New clsMisc

        Try

            If thrEml Is Nothing Then
                thrEml = New BGWThread(New BGWThread.MethodDel(AddressOf objEml.CheckEmail))
                thrEml.Start()
            End If

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("EmlErr.log", "Error: " & ex.Message)
        End Try

        objEml.Dispose()
        objMsc.Dispose()

    End Sub

    ''' <summary>
    ''' Runs clsVer.AutoChk on each tick.
    ''' </summary>
    Private Sub timVer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timVer.Tick

        Dim objVer As New clsVer

        objVer.AutoChk()
        objVer.Dispose()

    End Sub

    ''' <summary>
    ''' For each running task not yet flagged OverSent, emails txtOEml.Text once Started plus
    ''' nudOver minutes has passed and chkOver is set. For example, a task started at 10:00 with
    ''' nudOver 30 sends on the first tick after 10:30.
    ''' </summary>
    Private Sub timOver_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timOver.Tick

        Dim objDB As New clsDB
        Dim objTS As New clsTS
        Dim objMsc As New clsMisc
        Dim objEM As New clsEmail

        Dim oSets As Hashtable
        Dim dRows() As DataRow

        Try
            dRows = CType(objTS.GetTasks(clsTS.GetTaskTypes.GetAllRows, "Status='Running'"), DataRow())
            ' Exit Try leaves through Finally, so the objects are still disposed when no tasks are
            ' running.
            If dRows Is Nothing Then Exit Try

            For Each dR As DataRow In dRows
                If Not dR("OverSent") Then
                    oSets = CType(objDB.DeSer("Tsk(" & dR("TskNm") & ")", "Objs"), Hashtable)

                    If CType(oSets("chkOver.Checked"), Boolean) AndAlso Now > Date.Parse(dR("Started")).AddMinutes(CDbl(oSets("nudOver.Text"))) Then
                        Call objEM.TREmail(oSets("txtOEml.Text"), "", "", "Task " & dR("TskNm") & " is still Running...", "The Task: """ & dR("TskNm") & """ (Action: """ & dR("TskAct") & """) has run over its alloted time " & "limit of " & oSets("nudOver.Text") & " minutes. You may want to check on it.", "", "High", "", False)
                        ' Flags the row so later ticks skip this task.
                        dR("OverSent") = True
                    End If
                End If
            Next
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("EmlErr.log", "Error: " & ex.Message)
        Finally
            objDB.Dispose()
            objTS.Dispose()
            objMsc.Dispose()
            objEM.Dispose()
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Every window message passes through here. A hot key is handled and then, since it is not a
    ''' session-end query, still reaches the base handler through the Else.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)

        Dim msg2 As Message

        Dim objDB As New clsDB
        Dim objMsc As New clsMisc

        Const WM_HOTKEY = &H312
        Const WM_QUERYENDSESSION As Integer = &H11
        Const WM_CANCELMODE As Integer = 31

        Try
            If msg.Msg = WM_HOTKEY Then
                Me.hotKeyPressed(msg.WParam.ToInt32())
            End If

            If msg.Msg = WM_QUERYENDSESSION Then
                ' A session end is allowed only when dtTasks is empty and the query for
                ' shutdown-type tasks not marked deactivated returns Nothing. The database is
                ' closed before the base handler lets the session end.
                If dtTasks.Rows.Count = 0 And objDB.RunSQL("SELECT * FROM tblTS WHERE LOWER(SchTyp) Like '%shutdown%' AND LOWER(NextRun)<>'deactivated'", True) Is Nothing Then
                    objDB.DBClose()

                    MyBase.WndProc(msg)

                    Exit Try
                Else
                    'cancel the end of the session
                    msg2.Msg = WM_CANCELMODE
                    ' msg2 is a new Message with a zero handle. Only WM_CANCELMODE reaches the
                    ' base handler; the original query never does.
                    MyBase.WndProc(msg2)

                    ' MenuExit receives the message number, 17, instead of the -1 that the Exit
                    ' menu passes.
                    MenuExit(msg.Msg)
                End If
            Else
                MyBase.WndProc(msg)
            End If

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        objDB.Dispose()
        objMsc.Dispose()

    End Sub

    ''' <summary>
    ''' On resume it waits 10 seconds on the event's thread, then starts the version-check and
    ''' startup-check threads if their fields are Nothing. Other power modes do nothing.
    ''' </summary>
    Private Sub CheckForWake(ByVal sender As Object, ByVal e As Microsoft.Win32.PowerModeChangedEventArgs)

        Dim objSvc As New ServiceController("Network Connections")
        Dim objTS As New clsTS
        Dim objVer As New clsVer
        Dim objMsc As New clsMisc

        Try
            If e.Mode = Microsoft.Win32.PowerModes.Resume Then
                System.Threading.Thread.Sleep(10000)

                If thrChk Is Nothing Then
                    thrChk = New BGWThread(New BGWThread.MethodDel(AddressOf objVer.VerChk))
                    thrChk.Start()
                End If

                If thrSC Is Nothing Then
                    thrSC = New BGWThread(New BGWThread.MethodDel(AddressOf objTS.StartupChk))
                    thrSC.Start()
                End If
            End If

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("TRErr.log", "Error occured at Form Load. Details: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The order matters: power events are hooked, cross-thread checks are turned off and the form
    ''' hides before any worker starts. One scheduler pass runs at once so due tasks don't wait for
    ''' the first timer interval. Hot keys are then registered from the same options table, which is
    ''' Nothing when none is stored, so the default keys are used.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objTS As New clsTS
        Dim objEM As New clsEM
        Dim objDB As New clsDB
        Dim objMsc As New clsMisc
        Dim objVer As New clsVer
        Dim oSets As Hashtable

        Try
            AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf CheckForWake

            Control.CheckForIllegalCrossThreadCalls = False 'allows for the label refreshing on the task sch menu

            Me.Hide()

            'start check startups thread
            If thrSC Is Nothing Then
                thrSC = New BGWThread(New BGWThread.MethodDel(AddressOf objTS.StartupChk))
                thrSC.Start()
            End If

            ' timSch_Tick ignores its arguments, so Load's sender and e serve.
            timSch_Tick(sender, e)

            oSets = CType(objDB.DeSer("Options", "Objs"), Hashtable)
            RegHotKeys(oSets)
            If Not oSets Is Nothing Then
                objMsc.SetDflt(oSets("cboDflt.Text"))
                ' txtTim.Text is in minutes; for example 5 gives 5 * 60000 = 300000 ms.
                myMain.timEml.Interval = oSets("txtTim.Text") * 60000
                oSets = Nothing
            End If

            If thrEml Is Nothing Then
                thrEml = New BGWThread(New BGWThread.MethodDel(AddressOf objEM.CheckEmail))
                thrEml.Start()
            End If

            objMsc.MemCleanup()

            'start version check thread
            If thrChk Is Nothing Then
                thrChk = New BGWThread(New BGWThread.MethodDel(AddressOf objVer.VerChk))
                thrChk.Start()
            End If

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            objMsc.LogHndlr("TRErr.log", "Error occured at Form Load. Details: " & ex.Message)
        Finally
            oSets = Nothing
            objTS.Dispose()
            objEM.Dispose()
            objDB.Dispose()
            objMsc.Dispose()
            objVer.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' iType -1 exits the program. Any other value is passed as the Win32Shutdown flags, for
    ''' example 1 to shut down or 2 to reboot.
    ''' </summary>
    Public Sub TRExit(ByVal iType As Integer)    '-1 = exit TR; 0... = shutdown comp.

        ' frmSD and the task actions call this from their threads; the work runs on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer)(AddressOf TRExit), iType)
            Exit Sub
        End If

        Dim objDB As New clsDB
        Dim objMsc As New clsMisc

        Try
            ' Hot keys are released and every open window is closed before either the exit or the
            ' shutdown. A failure here is logged and the second step still runs.
            UnRegHotKey()

            If Not myTask Is Nothing Then myTask.Close()
            If Not mySch Is Nothing Then mySch.Close()
            If Not myEml Is Nothing Then myEml.Close()
            If Not mySrch Is Nothing Then mySrch.Close()
            If Not myOpt Is Nothing Then myOpt.Close()
            If Not myAbout Is Nothing Then myAbout.Close()
        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
        End Try

        Try
            If iType = -1 Then
                objDB.DBClose()

                ' The tray icon is disposed before End so it does not linger in the notification
                ' area after the process stops.
                If Not myMain.nicMain Is Nothing Then myMain.nicMain.Dispose()

                End
            End If

            objDB.DBClose()

            ' The moniker requests the Shutdown privilege, which Win32Shutdown needs to succeed.
            Dim objMan As Object = GetObject("Winmgmts:{impersonationLevel=impersonate,(Debug,Shutdown)}")
            Dim objRow As Object

            For Each objRow In objMan.InstancesOf("Win32_OperatingSystem")
                ' A nonzero return raises an exception. The Catch logs it and ends the process
                ' anyway.
                If objRow.Win32Shutdown(iType, 0) <> 0 Then Throw New Exception("An unknown error occured and the machine could not be shutdown.")
            Next

        Catch ex As Exception
            objMsc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            End
        End Try

        ' Reached only when the shutdown request returned without throwing.
        objMsc.Dispose()

    End Sub

    ''' <summary>
    ''' The ANSI entry point is declared with a ByRef Integer, so the screensaver check in
    ''' timSch_Tick gets its answer back as a nonzero or zero value.
    ''' </summary>
    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As Integer, ByVal fuWinIni As Integer) As Integer

End Class
