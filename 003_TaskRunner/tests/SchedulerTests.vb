Imports System.Windows.Forms

''' <summary>The Task Scheduler's run engine: next run times, the queue and the start-up check.</summary>
Public Class SchedulerTests

    Public Sub New()
        AppData.Load()
    End Sub

    Private Shared Function Sched(ByVal sKind As String, ByVal ParamArray kv() As Object) As Hashtable
        ' The schedule kind always goes first as cboSch.Text, and kv then follows as alternating
        ' key and value entries.
        Return NewTask("t", "Reminder Notification", New Object() {"cboSch.Text", sKind}.Concat(kv).ToArray())
    End Function

    Private Shared Function Fmt(ByVal d As Date) As String
        ' Time format, then date format, matching the text that GetRunTime returns.
        Return Format(d, sTFmt & " " & sDFmt)
    End Function

    ''' <summary>The first time after now, from start onwards in steps of days, that fits.</summary>
    Private Shared Function NextFit(ByVal start As Date, ByVal fits As Func(Of Date, Boolean), Optional ByVal iStep As Integer = 1) As Date
        ' It steps iStep days at a time from start, so fits must hold on one of those dates, or
        ' the loop never ends.
        Dim d As Date = start
        ' For example, with start on a Monday at 12:30, Now on that Monday at 14:00 and fits
        ' meaning Wednesday, Monday is not after Now, Tuesday does not fit, and Wednesday 12:30 is
        ' returned.
        Do Until d > Now AndAlso fits(d)
            d = d.AddDays(iStep)
        Loop
        Return d
    End Function

    <Fact>
    Public Sub GetRunTimeForEachScheduleKind()
        Dim ts As New clsTS
        Dim today As Date = Now.Date, at As Date = Now.Date.AddHours(12).AddMinutes(30)
        Dim lastDay = Function(d As Date) d.Day = Date.DaysInMonth(d.Year, d.Month)

        Assert.Equal("On Demand", ts.GetRunTime(Sched("On Demand")))
        ' A One-Time date already past gives "Never"; a future one gives that date and time.
        Assert.Equal("Never", ts.GetRunTime(Sched("One-Time", "dtpOnce.Value", Now.AddDays(-1))))
        Assert.Equal(Fmt(Now.AddDays(2)), ts.GetRunTime(Sched("One-Time", "dtpOnce.Value", Now.AddDays(2))))
        Assert.Equal("SS idle for 5 min.", ts.GetRunTime(Sched("ScreenSaver", "txtSS.Text", "5")))

        Dim hour As Date = today.AddHours(Now.Hour)
        ' Every 2 hours runs on the hour, e.g. at 14:37 the next run is 16:00.
        Assert.Equal(Fmt(hour.AddHours(2)), ts.GetRunTime(Sched("Daily", "cboDType.Text", "Hour(s)", "txtDaily.Text", "2")))
        ' Every 3 days at 12:30, never on the weekday of tomorrow, only from the 1st to the 28th. The
        ' days count from yesterday while today's time is still ahead.
        Dim skip As Integer = Now.AddDays(1).DayOfWeek
        ' Zero-padded "HH:mm" strings sort like times. Before 12:30 today's run is still ahead, so
        ' the 3-day steps count from yesterday and the first candidate is today + 2; after 12:30
        ' it is today + 3. For example, at 10:00 the first candidate is the day after tomorrow at
        ' 12:30.
        Dim first As Date = If(Format(Now, "HH:mm") < "12:30", at.AddDays(2), at.AddDays(3))
        ' DayOfWeek as an Integer counts from Sunday = 0, so if tomorrow is Tuesday the key is
        ' "chkD2.Checked", and that weekday is left out.
        Assert.Equal(Fmt(NextFit(first, Function(d) d.DayOfWeek <> skip AndAlso d.Day <= 28, 3)),
                     ts.GetRunTime(Sched("Daily", "cboDType.Text", "Day(s)", "txtDaily.Text", "3", "dtpTime.Value", at, "chkD" & skip & ".Checked", True,
                                         "chkDDay.Checked", True, "nudDDFrm.Text", "1", "nudDDTo.Text", "28")))
        ' Hourly between 00:00 and 00:30 only: midnight.
        Assert.Equal(Fmt(today.AddDays(1)), ts.GetRunTime(Sched("Daily", "cboDType.Text", "Hour(s)", "txtDaily.Text", "1", "chkDHour.Checked", True,
                                                                "dtpDHFrm.Value", today, "dtpDHTo.Value", today.AddMinutes(30))))
        ' Hourly between 23:59 and 23:59 only: the window's start, today's while it is ahead.
        Dim late As Date = today.AddMinutes(1439)
        ' late is today at 23:59 (1439 minutes after midnight).
        Assert.Equal(Fmt(If(Now < late, late, late.AddDays(1))), ts.GetRunTime(Sched("Daily", "cboDType.Text", "Hour(s)", "txtDaily.Text", "1", "chkDHour.Checked", True,
                                                                                "dtpDHFrm.Value", late, "dtpDHTo.Value", late)))
        ' Weekly on Wednesdays at 12:30.
        Assert.Equal(Fmt(NextFit(at, Function(d) d.DayOfWeek = DayOfWeek.Wednesday)),
                     ts.GetRunTime(Sched("Weekly", "cboWkly.Text", "1", "dtpTime.Value", at, "chkW3.Checked", True)))
        ' Monthly on the 28th, on the last day, on the first Monday and on the last Friday.
        Assert.Equal(Fmt(NextFit(at, Function(d) d.Day = 28)), ts.GetRunTime(Sched("Monthly", "rdoDay.Checked", True, "cboMthly.Text", "28", "dtpTime.Value", at)))
        ' "Last" with "Day" means the last day of the month.
        Assert.Equal(Fmt(NextFit(at, lastDay)), ts.GetRunTime(Sched("Monthly", "rdoWeek.Checked", True, "cboWOM.Text", "Last", "cboDOM.Text", "Day", "dtpTime.Value", at)))
        ' The first Monday of a month is the Monday that falls on day 1 to 7.
        Assert.Equal(Fmt(NextFit(at, Function(d) d.DayOfWeek = DayOfWeek.Monday AndAlso d.Day <= 7)),
                     ts.GetRunTime(Sched("Monthly", "rdoWeek.Checked", True, "cboWOM.Text", "First", "cboDOM.Text", "Monday", "dtpTime.Value", at)))
        ' The last Friday is the Friday whose date seven days on lies in the next month.
        Assert.Equal(Fmt(NextFit(at, Function(d) d.DayOfWeek = DayOfWeek.Friday AndAlso d.AddDays(7).Month <> d.Month)),
                     ts.GetRunTime(Sched("Monthly", "rdoWeek.Checked", True, "cboWOM.Text", "Last", "cboDOM.Text", "Friday", "dtpTime.Value", at)))
    End Sub

    <Fact>
    Public Sub ScheduleThatCannotBeMetGivesNoneAndALogLine()
        Dim ts As New clsTS
        Dim ht As Hashtable = Sched("Daily", "cboDType.Text", "Day(s)", "txtDaily.Text", "1", "dtpTime.Value", Now)
        ' All seven weekdays are excluded, so no day can ever fit.
        For d As Integer = 0 To 6
            ht("chkD" & d & ".Checked") = True
        Next
        Assert.Equal("None", ts.GetRunTime(ht))
        Assert.Contains("Could not calculate Run-Time.", LogText("TskSch.log"))
    End Sub

    <Fact>
    Public Sub TaskRunsThroughTheQueueAndIsWrittenBack()
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The file is checked straight after this call, so the run has ended by the time
        ' RunOnDemand returns.
        RunOnDemand(NewTask("Touch", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/usr/bin/touch", "roArg.Text", sOut))
        Assert.True(File.Exists(sOut))
        Dim row As DataRow = TaskRow("Touch")
        Assert.Equal("On Demand", row("NextRun"))
        Assert.Equal("", row("Status"))
        ' The last Format(Now, sDFmt).Length characters of LastRun are its date part, and their
        ' first two characters must match today's date in that format.
        Assert.StartsWith(Format(Now, sDFmt).Substring(0, 2), CStr(row("LastRun")).Substring(CStr(row("LastRun")).Length - Format(Now, sDFmt).Length))
        Assert.Contains("The Task: ""Touch"" was started manually.", LogText("TskSch.log"))
        Assert.Contains("The Task: ""Touch"" (Action: ""Run: /usr/bin/touch"") has been run.", LogText("TskSch.log"))
    End Sub

    <Fact>
    Public Sub TasksQueuedBehindAWaitingTaskRunWhenItEnds()
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' Only Await has chkWait, and it sleeps 2 s; both tasks queued behind it must still run,
        ' and the last one's status must be left empty.
        RunOnDemand(NewTask("Await", "Run Executable/Open File", "chkWait.Checked", True, "roMeth.Text", "Run Executable", "roFile.Text", "/bin/sleep", "roArg.Text", "2"),
                    NewTask("Behind1", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/usr/bin/touch", "roArg.Text", sOut & "1"),
                    NewTask("Behind2", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/usr/bin/touch", "roArg.Text", sOut & "2"))
        Assert.True(File.Exists(sOut & "1"))
        Assert.True(File.Exists(sOut & "2"))
        Assert.Equal("", TaskRow("Behind2")("Status"))
    End Sub

    <Fact>
    Public Sub StartupCheckRunsMissedTasksOrRetiresThem()
        Dim db As New clsDB, ts As New clsTS
        Dim sOut As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The daily time is 5 minutes ago, so today's run is missed and the next one falls
        ' tomorrow.
        Dim daily As Hashtable = NewTask("Missed", "Run Executable/Open File", "cboSch.Text", "Daily", "cboDType.Text", "Day(s)", "txtDaily.Text", "1",
                                         "dtpTime.Value", Now.AddMinutes(-5), "roMeth.Text", "Run Executable", "roFile.Text", "/usr/bin/touch", "roArg.Text", sOut)
        Dim once As Hashtable = NewTask("Once", "Reminder Notification", "cboSch.Text", "One-Time", "dtpOnce.Value", Now.AddMinutes(-5))
        Dim sPast As String = Format(Now.AddMinutes(-5), sTFmt & " " & sDFmt)
        For Each ht As Hashtable In {daily, once}
            db.ReSer(ht, "Tsk(" & ht("txtName.Text") & ")", "Objs")
            ' Old rows with these names are deleted first, so the inserts below do not duplicate
            ' them.
            db.RunSQL("DELETE FROM tblTS WHERE ItmNm='" & ht("txtName.Text") & "'", True)
        Next
        db.RunSQL("INSERT INTO tblTS VALUES('Missed','Run Executable/Open File','Run Daily','" & sPast & "','','')", True)
        db.RunSQL("INSERT INTO tblTS VALUES('Once','Reminder Notification','Run Once','" & sPast & "','','')", True)

        ' The startup option "Don't run" should retire missed tasks, moving them on without
        ' running them.
        db.ReSer(New Hashtable From {{"cboRun.Text", "Don't run"}}, "Options", "Objs")
        ts.StartupChk()
        Assert.Equal("Never", TaskRow("Once")("NextRun"))
        ' The expected run is tomorrow at dtpTime's time of day with its seconds taken off, e.g. a
        ' time of 09:55:42 gives tomorrow at 09:55:00.
        Assert.Equal(Fmt(Now.Date.AddDays(1).Add(CDate(daily("dtpTime.Value")).TimeOfDay).AddSeconds(-CDate(daily("dtpTime.Value")).Second)), TaskRow("Missed")("NextRun"))
        Assert.False(File.Exists(sOut))

        ' The second pass sets Missed back to the past, so it is missed again, this time with
        ' "Always run".
        db.RunSQL("UPDATE tblTS SET NextRun='" & sPast & "' WHERE ItmNm='Missed'", True)
        db.ReSer(New Hashtable From {{"cboRun.Text", "Always run"}}, "Options", "Objs")
        ts.StartupChk()
        WaitFor(Function() dtTasks.Rows.Count = 0 AndAlso thrTH Is Nothing)
        Assert.True(File.Exists(sOut))
        Assert.Contains("The Task: ""Missed"" was started by TaskRunner.", LogText("TskSch.log"))
        db.RunSQL("DELETE FROM tblTS WHERE ItmNm IN ('Missed','Once')", True)
        ClearOptions()
    End Sub
    <Fact>
    Public Sub ListSortIsKeptAndDatesSortAsDates()
        Dim sr As New clsSR
        Dim frm As New frmSch
        ' Column 3 holds the next run time, here sorted as dates with AltSort.
        frm.lvwSch.ListViewItemSorter = New clsSort With {.Column = 3, .SortType = CompType.csDate, .AltSort = True}
        sr.Save("TS", frm)
        Dim frm2 As New frmSch
        ' Save and then Restore into a fresh form must bring back the same sorter settings.
        sr.Restore("TS", frm2)
        Dim kept As clsSort = frm2.lvwSch.ListViewItemSorter
        Assert.Equal({3, CompType.csDate, True}, New Object() {kept.Column, kept.SortType, kept.AltSort})

        Dim items As ListViewItem() = {New ListViewItem({"soon", "", "", Fmt(Now.AddDays(1))}), New ListViewItem({"later", "", "", Fmt(Now.AddDays(40))}),
                                        New ListViewItem({"demand", "", "", "On Demand"}), New ListViewItem({"past", "", "", Fmt(Now.AddDays(-300))})}
        ' With date sorting, "On Demand" is expected first and the dates newest first: +40 days,
        ' +1 day, then -300 days.
        Array.Sort(items, Function(a, b) kept.Compare(a, b))
        Assert.Equal({"demand", "later", "soon", "past"}, items.Select(Function(i) i.Text))
        kept.SortType = CompType.csString : kept.AltSort = False
        Array.Sort(items, Function(a, b) kept.Compare(a, b))
        ' Sorted as plain text instead, "On Demand" is expected to come last.
        Assert.Equal("On Demand", items(items.Length - 1).SubItems(3).Text)
    End Sub
    ''' <summary>Saves a task as the editor does and lists it in the Task Scheduler window.</summary>
    Private Shared Sub SaveTask(ByVal ht As Hashtable, ByVal sSchTyp As String)
        Dim db As New clsDB, ts As New clsTS
        db.ReSer(ht, "Tsk(" & ht("txtName.Text") & ")", "Objs")
        ' NextRun comes from GetRunTime, so the row holds what the scheduler itself would work out
        ' for the task.
        db.RunSQL("INSERT INTO tblTS VALUES('" & ht("txtName.Text") & "','" & ht("cboAct.Text") & "','" & sSchTyp & "','" & ts.GetRunTime(ht) & "','','')", True)
    End Sub

    Private Shared Function ListItem(ByVal sName As String) As ListViewItem
        ' First throws if no item has that name.
        Return mySch.lvwSch.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sName)
    End Function

    Private Shared Sub SelectOnly(ByVal sName As String)
        For Each i As ListViewItem In mySch.lvwSch.Items
            ' Every other item is deselected and the named one is focused, so a menu action can
            ' act only on this task, whether it reads the selection or the focus.
            i.Selected = (i.Text = sName)
        Next
        mySch.lvwSch.FocusedItem = ListItem(sName)
    End Sub

    <Fact>
    Public Sub SchedulerWindowDeactivatesRunsAbortsAndDeletes()
        Dim db As New clsDB
        db.RunSQL("DELETE FROM tblTS", True)
        Dim at As Date = Now.Date.AddHours(12).AddMinutes(30)
        SaveTask(Sched("Daily", "txtName.Text", "Nightly", "cboDType.Text", "Day(s)", "txtDaily.Text", "1", "dtpTime.Value", at), "Run Daily")
        SaveTask(NewTask("Sleepy", "Run Executable/Open File", "roMeth.Text", "Run Executable", "roFile.Text", "/bin/sleep", "roArg.Text", "30"), "Run On Demand")
        ' Kept so the test can check that deactivating and then activating again brings back the
        ' same next run.
        Dim sNext As String = TaskRow("Nightly")("NextRun")
        mySch = New frmSch
        mySch.Show()
        ' Five boxes are expected by the end of this block, counted through boxes.Seen.
        Using boxes As New BoxAnswerer(DialogResult.Yes)
            SelectOnly("Nightly")
            mySch.mnuAct.PerformClick()
            Assert.Equal("Deactivated", TaskRow("Nightly")("NextRun"))
            Assert.Equal("Deactivated", ListItem("Nightly").SubItems(3).Text)
            ' A second click on the same menu item turns the task back on.
            mySch.mnuAct.PerformClick()
            Assert.Equal(sNext, TaskRow("Nightly")("NextRun"))

            SelectOnly("Sleepy")
            mySch.mnuRun.PerformClick()
            WaitFor(Function()
                        ' DoEvents handles the form's pending messages while the test waits, since
                        ' the run was started from the window.
                        Windows.Forms.Application.DoEvents()
                        Return dtTasks.Select("Status='Running'").Length = 1
                    End Function)
            ' The list item is refreshed before Abort, so the window sees Sleepy as running.
            mySch.ItemRefresh("Sleepy")
            SelectOnly("Sleepy")
            mySch.mnuAbort.PerformClick()
            WaitFor(Function() dtTasks.Rows.Count = 0 AndAlso thrTH Is Nothing)
            Assert.Equal("Canceled.", TaskRow("Sleepy")("Status"))
            Assert.Contains("The Task: ""Sleepy"" (Action: ""Run Executable/Open File"") was canceled.", LogText("TskSch.log"))

            SelectOnly("Nightly")
            ' Delete must remove the row, the saved task object and the list item.
            mySch.mnuDelete.PerformClick()
            Assert.Null(db.RunSQL("SELECT ItmNm FROM tblTS WHERE ItmNm='Nightly'", True))
            Assert.Null(db.DeSer("Tsk(Nightly)", "Objs"))
            Assert.DoesNotContain("Nightly", mySch.lvwSch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal(5, boxes.Seen.Count)
        End Using
        mySch.Close()
        db.RunSQL("DELETE FROM tblTS", True)
    End Sub
    ''' <summary>Opens the task editor for a new pop-up reminder with a name and a schedule kind.</summary>
    Private Shared Function Editor(ByVal sName As String, ByVal sSch As String) As frmTask
        ' The new editor becomes the shared myTask; a completion pop-up with its text gives the
        ' reminder an action to save.
        myTask = New frmTask
        myTask.Show()
        myTask.txtName.Text = sName
        myTask.cboAct.Text = "Reminder Notification"
        myTask.cboSch.Text = sSch
        myTask.chkCplt.Checked = True : myTask.chkCPop.Checked = True : myTask.rnPop.Text = "Stand up"
        Return myTask
    End Function

    <Fact>
    Public Sub EditorSavesTheScheduleOrRefusesWithItsMessage()
        Dim db As New clsDB, ts As New clsTS
        db.RunSQL("DELETE FROM tblTS", True)
        Dim frm As frmTask = Editor("Morning", "Weekly")
        ' chkW1 and chkW4 stand for Monday and Thursday.
        frm.chkW1.Checked = True : frm.chkW4.Checked = True
        frm.btnOK.PerformClick()
        Dim row As DataRow = TaskRow("Morning")
        Assert.Equal("Reminder Notification", row("ItmAct"))
        Assert.StartsWith("Run every 1 Week(s) on: ", CStr(row("SchTyp")))
        ' The saved NextRun must equal GetRunTime on the task object the editor stored.
        Assert.Equal(ts.GetRunTime(db.DeSer("Tsk(Morning)", "Objs")), row("NextRun"))

        Using boxes As New BoxAnswerer(Windows.Forms.DialogResult.No)
            ' These three saves are each expected to be refused with a box: an empty name, the
            ' name "Morning" taken again, and Weekly with no day ticked.
            Editor("", "On Demand").btnOK.PerformClick()
            Editor("Morning", "On Demand").btnOK.PerformClick()
            Editor("Weekday", "Weekly").btnOK.PerformClick()
            Assert.Equal(3, boxes.Seen.Count)
        End Using
        ' COUNT(*) comes back as a Long, hence 1L; only Morning's row may exist.
        Assert.Equal(1L, db.RunSQL("SELECT COUNT(*) FROM tblTS", True))
        ' The refused On Demand save under the same name must not have overwritten Morning's
        ' weekly schedule.
        Assert.StartsWith("Run every 1 Week(s)", CStr(TaskRow("Morning")("SchTyp")))
        db.RunSQL("DELETE FROM tblTS", True)
    End Sub
    <Fact>
    Public Sub PropertiesEditAndCloneGoThroughTheEditor()
        Dim db As New clsDB
        db.RunSQL("DELETE FROM tblTS", True)
        Dim frm As frmTask = Editor("Lunch", "Weekly")
        frm.chkW2.Checked = True
        frm.btnOK.PerformClick()
        mySch = New frmSch
        mySch.Show()
        Using boxes As New BoxAnswerer(Windows.Forms.DialogResult.Yes,
                                       Sub(f)
                                           Dim editor As frmTask = f
                                           ' An editor with an empty name is treated as the clone
                                           ' and named Supper; otherwise it is the Properties
                                           ' editor, and the pop-up text is changed.
                                           If editor.txtName.Text = "" Then editor.txtName.Text = "Supper" Else editor.rnPop.Text = "Drink water"
                                           editor.btnOK.PerformClick()
                                       End Sub)
            SelectOnly("Lunch")
            mySch.mnuProp.PerformClick()
            ' Properties saved the change to Lunch's stored task.
            Assert.Equal("Drink water", db.DeSer("Tsk(Lunch)", "Objs")("rnPop.Text"))
            SelectOnly("Lunch")
            mySch.ctmClone.PerformClick()
        End Using
        ' The clone is made after the edit, so it copies Lunch's schedule type and the new pop-up
        ' text.
        Assert.Equal(TaskRow("Lunch")("SchTyp"), TaskRow("Supper")("SchTyp"))
        Assert.Equal("Drink water", db.DeSer("Tsk(Supper)", "Objs")("rnPop.Text"))
        Assert.Equal({"Lunch", "Supper"}, mySch.lvwSch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))
        mySch.Close()
        db.RunSQL("DELETE FROM tblTS", True)
    End Sub
End Class
