' Holds the application's shared state and its entry point: global form references, worker-thread
' slots, the task process array, SQLite connections keyed by integer, and path and date-format
' strings. Main calls AppLoad to fill these globals before it creates and runs the main form, so
' any form reading them depends on that order. The menu routines create each secondary window only
' while its global reference is Nothing, and otherwise bring the existing one forward. Failures
' are written through clsMisc.LogHndlr to ErrTrace.log and shown in a message box rather than
' passed to the caller.
Imports System.Diagnostics.Process
Imports System.IO
Imports System.Windows.Forms
Imports TaskRunner.modFunc

Module modMain
    ''' <summary>
    ''' Shared window references; the Menu routines test several of these for Nothing to choose
    ''' between creating a form and activating the one already open.
    ''' </summary>
    Public myMain As frmMain
    Public mySch As frmSch
    Public myEml As frmEml
    Public myTask As frmTask
    Public mySrch As frmSrch
    Public myOpt As frmOpt
    Public myAbout As frmAbout
    Public mySD As frmSD
    Public myWait As frmWait
    ''' <summary>
    ''' Stays False unless the saved options hold a non-Nothing "chkRB.Checked" value.
    ''' </summary>
    Public bRB As Boolean = False
    Public thrSch, thrTH, thrSC, thrEml, thrChk As modFunc.BGWThread
    ''' <summary>
    ''' An upper bound of 9 gives ten slots, indexes 0 through 9; thrTsk has the same bounds.
    ''' </summary>
    Public prcTsk(9) As Process 'Array of process necessary to run tasks.
    Public thrTsk(9) As modFunc.BGWThread
    Public bgw As modFunc.BGWThread
    Public con As SortedList(Of Integer, System.Data.SQLite.SQLiteConnection) = New SortedList(Of Integer, System.Data.SQLite.SQLiteConnection)()
    ''' <summary>
    ''' sAPath and sDPath carry no trailing backslash, so callers append "\name" to build paths.
    ''' </summary>
    Public sAPath, sDPath, sTFmt, sDFmt As String
    ''' <summary>
    ''' Set by AppLoad, either from the saved "nudLog.Text" option or 512 when no options exist.
    ''' </summary>
    Public iLog As Integer
    Public dtTasks As DataTable
#Region "Startup and EXE Related Functions"
    Sub Main()
        Dim myL As New clsMisc
        Try
            Application.EnableVisualStyles()
            ' Pending window messages are processed before the slower database startup in AppLoad.
            Application.DoEvents()
            AppLoad()
            myMain = New frmMain
            Application.Run(myMain)
        Catch ex As Exception
            ' Any exception escaping startup or the message loop is logged with its stack trace,
            ' reported, and then ends the process.
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox("A critical error has occured." & vbCrLf & vbCrLf & "Details: " & ex.Message, MsgBoxStyle.Critical)
            End
        End Try
        ' Reached only after Application.Run returns, when the main form has closed.
        myL.Dispose()
    End Sub

    Public Sub AppLoad()
        Dim myDB As New clsDB
        Dim myLog As New clsMisc
        Dim dtTmp As DataTable, htOpts As Hashtable
        Dim iCnt As Integer
        Try
            ' For example, "C:\Apps\TR\" becomes "C:\Apps\TR", so later concatenation yields a
            ' single separator.
            sAPath = Application.StartupPath.TrimEnd("\")
            ' Under a debugger, data is kept beside the executable; otherwise it goes in the
            ' user's roaming application-data folder under TaskRunner.
            If Debugger.IsAttached Then
                sDPath = Application.StartupPath.TrimEnd("\")
            Else
                sDPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData).TrimEnd("\") & "\TaskRunner"
            End If
            If Not Directory.Exists(sDPath) Then Directory.CreateDirectory(sDPath)
            Try
                ' The count includes this process, so more than one "TRunner" process means
                ' another copy is running. If enumeration fails, the error is logged and startup
                ' continues.
                If GetProcessesByName("TRunner").Length > 1 Then
                    MsgBox("An instance of TaskRunner is already running on this machine.", MsgBoxStyle.Information)
                    End
                End If
            Catch ex As Exception
                myLog.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            End Try
            ' The database has to exist before the options can be read from it.
            myDB.DBCreate()
            htOpts = myDB.DeSer("Options", "Objs")
            ' The option text is converted implicitly to Integer when assigned.
            If htOpts Is Nothing Then iLog = 512 Else iLog = htOpts("nudLog.Text")

            Try
                ' Leaving the Try here keeps bRB at its default of False.
                If htOpts Is Nothing OrElse htOpts("chkRB.Checked") Is Nothing Then
                    Exit Try
                End If
                bRB = htOpts("chkRB.Checked")
            Catch ex As Exception
                myLog.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            End Try

            ' en-US gets a fixed 12-hour time and two-digit-year date; every other culture uses
            ' its own short patterns.
            If Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                sTFmt = "hh:mm tt"
                sDFmt = "MM/dd/yy"
            Else
                sTFmt = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                sDFmt = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            End If
            Try
                ' Clears the Status column of every tblTS row at each startup.
                myDB.RunSQL("UPDATE tblTS SET Status=''", True)
            Catch ex As Exception
                myLog.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            End Try

            Try
                ' For each row, Display becomes the name followed by " - Waiting for next Email
                ' Check" and ActNew becomes 'L'. Single quotes are doubled, so a name like O'Neil
                ' is written as 'O''Neil'. The row is matched case-insensitively by comparing
                ' LOWER(ItmNm) with the lower-cased name.
                dtTmp = myDB.RunSQL("SELECT * FROM tblEM ORDER BY ItmNm", False)
                If dtTmp IsNot Nothing Then
                    For iCnt = 0 To dtTmp.Rows.Count - 1
                        myDB.RunSQL("UPDATE tblEM SET Display='" & Replace(dtTmp.Rows(iCnt)(0).ToString, "'", "''") & " - Waiting for next Email Check'" & _
                                    ",ActNew='L' WHERE LOWER(ItmNm)='" & Replace(LCase(dtTmp.Rows(iCnt)(0).ToString), "'", "''") & "'", True)
                    Next
                End If
            Catch ex As Exception
                myLog.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            End Try

        Catch ex As Exception
            ' Failures outside the inner Try blocks go to both the trace log and the user-visible
            ' TRErr.log.
            myLog.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            myLog.LogHndlr("TRErr.log", "Error occured on App Load. Details: " & ex.Message)
        End Try
        htOpts = Nothing : dtTmp = Nothing
        myDB.Dispose() : myLog.Dispose()
    End Sub

#End Region
#Region "Menu Related Functions"
    ''' <summary>
    ''' Closes a window chosen by its global's name; any other string is ignored. The named form
    ''' must already exist.
    ''' </summary>
    Public Sub MenuCls(ByVal sFrm As String)
        Select Case sFrm
            Case "mySch"
                mySch.Close()
            Case "myEml"
                myEml.Close()
        End Select
    End Sub

    Public Sub MenuExit(ByVal iFlag As Integer)
        Dim myL As New clsMisc
        Try
            If mySD Is Nothing Then
                mySD = New frmSD
                ' The flag travels to frmSD through its Tag property.
                mySD.Tag = iFlag
                mySD.Show() : mySD.Activate()
            Else
                mySD.Activate()
            End If
        Catch ex As Exception
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myL.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the whole error log into a new viewer form; the Tag marks which log it shows. The
    ''' reader is closed after the Try block whether or not the read succeeded.
    ''' </summary>
    Public Sub MenuTRLog()
        Dim sR As StreamReader, frmL As frmLog
        Try
            If Not File.Exists(sDPath & "\logs\TRErr.log") Then
                MsgBox("That log file does not exist. No errors have been logged yet.", MsgBoxStyle.Information)
            Else
                sR = New StreamReader(sDPath & "\logs\TRErr.log")
                frmL = New frmLog
                frmL.Text = "TaskRunner Error Log"
                frmL.txtLog.Text = sR.ReadToEnd
                frmL.Tag = "TRLog"
                frmL.Show() : frmL.Activate()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        If sR IsNot Nothing Then sR.Close() : sR = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as MenuTRLog, for TskSch.log.
    ''' </summary>
    Public Sub MenuTSLog()
        Dim sR As StreamReader, frmL As frmLog
        Try
            If Not File.Exists(sDPath & "\logs\TskSch.log") Then
                MsgBox("That log file does not exist. No errors have been logged yet.", MsgBoxStyle.Information)
            Else
                sR = New StreamReader(sDPath & "\logs\TskSch.log")
                frmL = New frmLog
                frmL.Text = "Task Scheduler Log"
                frmL.txtLog.Text = sR.ReadToEnd
                frmL.Tag = "TSLog"
                frmL.Show() : frmL.Activate()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        If sR IsNot Nothing Then sR.Close() : sR = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as MenuTRLog, for EmlErr.log.
    ''' </summary>
    Public Sub MenuEMLog()
        Dim sR As StreamReader, frmL As frmLog
        Try
            If Not File.Exists(sDPath & "\logs\EmlErr.log") Then
                MsgBox("That log file does not exist. No errors have been logged yet.", MsgBoxStyle.Information)
            Else
                sR = New StreamReader(sDPath & "\logs\EmlErr.log")
                frmL = New frmLog
                frmL.Text = "Email Monitor Error Log"
                frmL.txtLog.Text = sR.ReadToEnd
                frmL.Tag = "EMLog"
                frmL.Show() : frmL.Activate()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        If sR IsNot Nothing Then sR.Close() : sR = Nothing
    End Sub

    Public Sub MenuSch()
        Dim myS As New clsMisc, myV As New clsVer
        Try
            ' Runs before the window is opened; if it throws, the form is not shown and the error
            ' is reported.
            myV.VerChk2()
            If mySch Is Nothing Then
                mySch = New frmSch
                mySch.Show() : mySch.Activate()
            Else
                mySch.Activate()
            End If
        Catch ex As Exception
            myS.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myS.Dispose() : myV.Dispose()
    End Sub

    Public Sub MenuEMon()
        Dim myS As New clsMisc, myV As New clsVer
        Try
            myV.VerChk2()
            If myEml Is Nothing Then
                myEml = New frmEml
                myEml.Show() : myEml.Activate()
            Else
                myEml.Activate()
            End If
        Catch ex As Exception
            myS.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myS.Dispose() : myV.Dispose()
    End Sub

    Public Sub MenuSrch()
        Dim myS As New clsMisc, myV As New clsVer
        Try
            myV.VerChk2()
            If mySrch Is Nothing Then
                mySrch = New frmSrch
                mySrch.Show() : mySrch.Activate()
            Else
                mySrch.Activate()
            End If
        Catch ex As Exception
            myS.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myS.Dispose() : myV.Dispose()
    End Sub

    ''' <summary>
    ''' "eml" selects the second tab and "ftp" the third; any other value leaves the current tab.
    ''' The choice also applies to an already open form.
    ''' </summary>
    Public Sub MenuOpt(Optional ByVal sType As String = "")
        Dim myS As New clsMisc, myV As New clsVer
        Try
            myV.VerChk2()
            If myOpt Is Nothing Then
                myOpt = New frmOpt
                myOpt.Show() : myOpt.Activate()
            Else
                myOpt.Activate()
            End If
            If sType = "eml" Then
                myOpt.tabOpt.SelectedIndex = 1
            ElseIf sType = "ftp" Then
                myOpt.tabOpt.SelectedIndex = 2
            End If
        Catch ex As Exception
            myS.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myS.Dispose() : myV.Dispose()
    End Sub
    Public Sub MenuTH()
        Dim myL As New clsMisc
        Try
            ' Opens the local help page through clsMisc. If that throws, the page path is passed
            ' straight to IExplore.exe as a fallback, and only a failure of that second launch is
            ' shown to the user.
            myL.OpenBrowser(sAPath & "\trhelp.html")
        Catch ex As Exception
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            Try
                Dim myP As New ProcessStartInfo("IExplore.exe", sAPath & "\trhelp.html")
                Start(myP)
            Catch ex1 As Exception
                MsgBox(ex1.Message, MsgBoxStyle.Exclamation)
            End Try
        End Try
        myL.Dispose()
    End Sub
    Public Sub MenuOH()
        Dim myL As New clsMisc
        Try
            ' A failure here is logged, and the user is given the address to type in by hand.
            myL.OpenBrowser("http://www.weltenex.com/taskrunner-help.html")
        Catch ex As Exception
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox("An error occured while trying to access WelteNex.com. Please go to " & _
                   "WelteNex.com/taskrunner-help.html to access the help documentation.", MsgBoxStyle.Exclamation)
        End Try
        myL.Dispose()
    End Sub
    Public Sub MenuTF()
        Dim myL As New clsMisc
        Try
            ' Same handling as MenuOH, for the forum page.
            myL.OpenBrowser("http://www.weltenex.com/trforum/")
        Catch ex As Exception
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox("An error occured while trying to access WelteNex.com. Please go to " & _
                   "WelteNex.com/trforum to access the TaskRunner forum.", MsgBoxStyle.Exclamation)
        End Try
        myL.Dispose()
    End Sub
    Public Sub MenuAbout()
        Dim myL As New clsMisc
        Try
            If myAbout Is Nothing Then
                myAbout = New frmAbout
                ' ShowDialog blocks until the dialog closes; the form is then disposed and the
                ' global reset so the next call builds a fresh one. The Else branch runs only if
                ' myAbout is set before this call.
                myAbout.ShowDialog()
                If myAbout IsNot Nothing Then myAbout.Dispose()
                myAbout = Nothing
            Else
                myAbout.Focus()
            End If
        Catch ex As Exception
            myL.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        myL.Dispose()
    End Sub
#End Region
End Module
