' Computes the display string for a scheduled task's next run time from a Hashtable of form
' control values keyed as "control.Property". GetRunTime answers the On Demand, One-Time and
' ScreenSaver kinds directly. For Daily, Weekly and Monthly it takes a starting candidate from
' RTStart or the caller, then steps it forward until it is later than now and RunWindow accepts
' it. RunWindow applies the per-schedule filters: skipped weekdays, hour window, day-of-month and
' month ranges. Every search loop stops after ten seconds of wall-clock time, and any failure is
' logged and reported as "None".
Imports System.Threading
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Management

Partial Module modFunc
    Partial Public Class clsTS : Implements IDisposable

        ''' <summary>
        ''' Returns "On Demand", "Never", a screensaver text, a formatted time, or "None" on
        ''' failure. datNext lets a caller supply the starting candidate; any value in the default's
        ''' year is treated as absent and replaced by RTStart.
        ''' </summary>
        Public Function GetRunTime(ByVal ht As Hashtable, _
               Optional ByVal datNext As DateTime = #5/10/1976#) As String

            Dim clsDB As New clsDB(, sAPath)
            ' clsFunc supplies LogHndlr for the catch block; both objects are disposed before
            ' returning.
            Dim clsFunc As New clsMisc(, sAPath)

            Dim datNow As DateTime
            Dim strTemp As String
            Dim intDay As Integer
            Dim intWeeks As Integer
            Dim intRecurrence As Integer

            Try
                'Get run-time for tasks that start daily
                If ht("cboSch.Text") = "On Demand" Then
                    strTemp = "On Demand"
                ElseIf ht("cboSch.Text") = "One-Time" Then
                    ' A one-time date that is past, or that renders the same as now under sTFmt
                    ' and sDFmt, counts as already run and yields "Never".
                    If ht("dtpOnce.Value") <= Now Or Format(ht("dtpOnce.Value"), sTFmt & " " & sDFmt) = Format(Now, sTFmt & " " & sDFmt) Then
                        strTemp = "Never"
                    Else
                        strTemp = Format(ht("dtpOnce.Value"), sTFmt & " " & sDFmt)
                    End If
                ElseIf ht("cboSch.Text") = "ScreenSaver" Then
                    strTemp = "SS idle for " & ht("txtSS.Text") & " min."
                Else

                    'If datNext is not used, then make sure run-time exists; for case: when saved, start-time is null
                    If datNext.Year = 1976 Then
                        datNext = RTStart(ht)
                    End If
                    ' datNow records when the search started; every loop compares against it to
                    ' give up after ten seconds.
                    datNow = Now

                    If ht("cboSch.Text") = "Daily" Then

                        'If time is past today, set it to yesterday, so when processing, use-case is if re-enabling a daily task from yesterday
                        If ht("cboDType.Text") = "Day(s)" And Format(Now, "HH:mm") < Format(datNext, "HH:mm") Then
                            ' Example: every 1 day at 10:00 with now at 09:00 drops datNext to
                            ' yesterday 10:00, so the first loop pass gives today 10:00.
                            datNext = datNext.AddDays(-1)

                            'used for set-time between values
                        ElseIf ht("chkDHour.Checked") Then
                            ' For minutes and hours the stepping starts one interval before today's
                            ' window start, so runs fall on From plus whole intervals and From
                            ' itself is the first candidate.
                            datNext = New DateTime(Now.Year, Now.Month, Now.Day, DateTime.Parse(ht("dtpDHFrm.Value")).Hour, DateTime.Parse(ht("dtpDHFrm.Value")).Minute, 0)
                            ' The multiplier is 60 for hours, 1 for minutes and 0 otherwise.
                            ' Example: every 15 minutes from 08:00 starts at 07:45, so the loop
                            ' tests 08:00, 08:15 and so on, and at 09:07 returns 09:15.
                            datNext = datNext.AddMinutes(-Val(ht("txtDaily.Text")) * IIf(ht("cboDType.Text") = "Hour(s)", 60, IIf(ht("cboDType.Text") = "Minute(s)", 1, 0)))
                        End If
                        ' Each branch adds one interval and stops at the first candidate after now
                        ' that RunWindow accepts; txtDaily text is converted implicitly, so
                        ' non-numeric text throws and ends in "None".
                        Do

                            ' When datNext is not supplied and the hour window is off, RTStart
                            ' starts minute and hour schedules at the top of the current hour, so
                            ' at 09:07 every 20 minutes gives 09:20.
                            If ht("cboDType.Text") = "Minute(s)" Then
                                datNext = datNext.AddMinutes(ht("txtDaily.Text"))
                                If datNext > Now And RunWindow(ht, datNext) Then Exit Do

                            ElseIf ht("cboDType.Text") = "Hour(s)" Then
                                datNext = datNext.AddHours(ht("txtDaily.Text"))
                                If datNext > Now And RunWindow(ht, datNext) Then Exit Do

                            ElseIf ht("cboDType.Text") = "Day(s)" Then
                                datNext = datNext.AddDays(ht("txtDaily.Text"))
                                If datNext > Now And RunWindow(ht, datNext) Then Exit Do
                            End If

                            ' The guard measures elapsed real time, not iterations, so criteria
                            ' that never match end here and the catch returns "None".
                            If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                        Loop

                        'Get run-time occurring every week
                    ElseIf ht("cboSch.Text") = "Weekly" Then

                        ' Example: cboWkly 2 gives 8 days, so stepping from Saturday lands on the
                        ' Sunday after next and skips one whole week; a value of 1 walks every
                        ' week day by day.
                        intWeeks = (ht("cboWkly.Text") - 1) * 7 + 1
                        ' Backing up a day when the run time is still ahead today lets today
                        ' itself be tested after the first step.
                        If Format(Now, "HH:mm") < Format(datNext, "HH:mm") Then datNext = datNext.AddDays(-1)
                        Do
                            If datNext.DayOfWeek = DayOfWeek.Saturday Then

                                'if next run-time occurs on Saturday, then next run-time occurs on sheduled Sat., depending on run-frequency
                                datNext = datNext.AddDays(intWeeks)
                            Else

                                'if next run-time occurs before Saturday, then go to next week
                                datNext = datNext.AddDays(1)
                            End If
                            ' The key uses DayOfWeek's integer, Sunday 0 to Saturday 6, so chkW3
                            ' is Wednesday; only ticked days are accepted.
                            If datNext > Now And ht("chkW" & CType(datNext.DayOfWeek, Integer) & ".Checked") And RunWindow(ht, datNext) Then Exit Do
                            If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                        Loop

                        'Get run-time occurring every month
                    ElseIf ht("cboSch.Text") = "Monthly" Then
                        If ht("rdoDay.Checked") Then
                            If Format(Now, "HH:mm") < Format(datNext, "HH:mm") Then datNext = datNext.AddDays(-1)
                            Do
                                datNext = datNext.AddDays(1)
                                ' cboMthly text is compared with the day number through late-bound
                                ' conversion, so a day a month lacks, such as 31, is passed over
                                ' until a month that has it.
                                If datNext > Now And ht("cboMthly.Text") = datNext.Day And RunWindow(ht, datNext) Then Exit Do
                                If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                            Loop
                        ElseIf ht("rdoWeek.Checked") Then
                            If ht("cboWOM.Text") = "Last" Then
                                If ht("cboDOM.Text") = "Day" Then
                                    ' The date is kept when the run time is still ahead today,
                                    ' allowing a run on the last day itself; otherwise one day is
                                    ' added so a current last day is left behind.
                                    If Format(Now, "HH:mm") < Format(datNext, "HH:mm") Then
                                        datNext = datNext
                                    Else
                                        'If time is later than exec. time, then set to next month
                                        datNext = datNext.AddDays(1)
                                    End If
                                    Do
                                        ' Jumps to the last day of datNext's month, keeping the
                                        ' time. Example: on the 31st at 11:00 with a 10:00 run,
                                        ' datNext moves to the 1st and then to the next month's
                                        ' last day.
                                        datNext = datNext.AddDays(DateTime.DaysInMonth(datNext.Year, datNext.Month) - datNext.Day)
                                        If datNext > Now And RunWindow(ht, datNext) Then Exit Do

                                        'set datNext to next month after last day of exec. month
                                        datNext = datNext.AddDays(1)
                                        If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                                    Loop
                                Else
                                    ' get last DOW in month
                                    datNext = datNext.AddDays(DateTime.DaysInMonth(Now.Year, Now.Month) - Now.Day)
                                    ' Walks backward from the month's last day, comparing the full
                                    ' weekday name as formatted by the current culture with
                                    ' cboDOM.Text, so the combo text must match that name.
                                    Do
                                        If Format(datNext, "dddd") = ht("cboDOM.Text") Then

                                            '(1) if after today
                                            '(2) if today but before time
                                            If Now.Date < datNext.Date And RunWindow(ht, datNext) Then
                                                Exit Do
                                            ElseIf Now.Date = datNext.Date And Format(Now, "HH:mm") < Format(datNext, "HH:mm") And RunWindow(ht, datNext) Then
                                                Exit Do
                                            Else

                                                'Otherwise move to next month and get last occurrence of DOW
                                                datNext = datNext.AddMonths(1)
                                                ' AddMonths keeps the day number, capped to the
                                                ' month's length, and this line moves to that
                                                ' month's last day, where the backward walk
                                                ' restarts.
                                                datNext = datNext.AddDays(DateTime.DaysInMonth(datNext.Year, datNext.Month) - datNext.Day)
                                            End If
                                        Else

                                            'move to previous day until you hit matching day of week
                                            datNext = datNext.AddDays(-1)
                                        End If
                                        If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                                    Loop
                                End If
                            Else

                                'NOT Last
                                If ht("cboWOM.Text") = "First" Then
                                    intRecurrence = 1
                                ElseIf ht("cboWOM.Text") = "Second" Then
                                    intRecurrence = 2
                                ElseIf ht("cboWOM.Text") = "Third" Then
                                    intRecurrence = 3
                                ElseIf ht("cboWOM.Text") = "Fourth" Then
                                    intRecurrence = 4
                                End If

                                'set date to last day in month before this month
                                datNext = datNext.AddDays(-Now.Day)
                                Do
                                    'move datNext to next day
                                    datNext = datNext.AddDays(1)
                                    'compare datNext with weekday; only count weekdays that match weekday
                                    If Format(datNext, "dddd") = ht("cboDOM.Text") Then intDay += 1

                                    ' intDay counts matching weekdays from the 1st, so equality
                                    ' with intRecurrence marks the Nth one, such as the second
                                    ' Tuesday.
                                    If intDay = intRecurrence And Format(datNext, "dddd") = ht("cboDOM.Text") Then

                                        '(1) if after today
                                        '(2) if today but before time
                                        If Now.Date < datNext.Date And RunWindow(ht, datNext) Then
                                            Exit Do
                                        ElseIf Now.Date = datNext.Date And Format(Now, "HH:mm") < Format(datNext, "HH:mm") And RunWindow(ht, datNext) Then
                                            Exit Do
                                        Else
                                            ' Example: on the 8th, AddMonths(1) gives the 8th of
                                            ' next month and subtracting 8 days gives this month's
                                            ' last day, so counting restarts on next month's 1st.
                                            intDay = 0
                                            datNext = datNext.AddMonths(1)
                                            datNext = datNext.AddDays(-datNext.Day)
                                        End If
                                    End If
                                    If Now > datNow.AddSeconds(10) Then Throw New Exception("Your scheduling criteria was too limited. No date was returned.")
                                Loop
                            End If
                        End If
                    End If
                    strTemp = Format(datNext, sTFmt & " " & sDFmt)
                End If
            Catch ex As Exception
                ' Errors, including the ten-second guard, are written with their stack trace to
                ' one log and summarized in another; the caller gets "None" rather than an
                ' exception.
                clsFunc.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
                strTemp = "None"
                clsFunc.LogHndlr("TskSch.log", "Could not calculate Run-Time. Details: " & ex.Message)
            End Try
            datNext = Nothing
            intDay = 0
            intWeeks = 0
            clsDB.Dispose()
            clsFunc.Dispose()
            Return strTemp
        End Function

        ''' <summary>
        ''' With no strTime, builds today's start from the schedule fields; otherwise CDate parses
        ''' strTime using the current culture and throws on text it cannot read.
        ''' </summary>
        Private Function RTStart(Optional ByVal ht As Hashtable = Nothing, Optional ByVal strTime As String = "") As DateTime
            'Get Start Time
            If strTime = "" Then
                'Check if sched. is mult's of minutes/hours
                If Not (ht("cboSch.Text") = "Daily" And (ht("cboDType.Text") = "Minute(s)" Or ht("cboDType.Text") = "Hour(s)")) Then
                    Dim datNow As DateTime = Now
                    ' ht("dtpTime.Value") is late-bound, so it must hold a DateTime; seconds are
                    ' zeroed so candidates fall on whole minutes.
                    RTStart = New DateTime(datNow.Year, Now.Month, Now.Day, ht("dtpTime.Value").Hour, ht("dtpTime.Value").Minute, 0)
                Else
                    RTStart = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
                End If
            Else
                RTStart = CDate(strTime)
            End If

            strTime = Nothing
            ht = Nothing
        End Function

        ''' <summary>
        ''' Returns False for any candidate a configured filter rejects and True otherwise; schedule
        ''' kinds other than Daily, Weekly and Monthly pass everything.
        ''' </summary>
        Private Function RunWindow(ByRef ht As Hashtable, ByRef dat As DateTime) As Boolean
            If ht("cboSch.Text") = "Daily" Then
                ' For Daily, a ticked chkD box marks a weekday to skip, the opposite of the Weekly
                ' chkW boxes, which mark days to run.
                If CBool(ht("chkD" & CType(dat.DayOfWeek, Integer) & ".Checked")) Then Return False 'Day Check
                If ht("chkDHour.Checked") And (ht("cboDType.Text") = "Minute(s)" Or ht("cboDType.Text") = "Hour(s)") Then 'Time Check
                    ' Zero-padded 24-hour HH:mm strings compare in time order, so From and To are
                    ' inclusive; a From later than To rejects every time.
                    If Not (Format(dat, "HH:mm") >= Format(ht("dtpDHFrm.Value"), "HH:mm") And Format(dat, "HH:mm") <= Format(ht("dtpDHTo.Value"), "HH:mm")) Then Return False
                End If
                ' The day-of-month range is inclusive at both ends; AndAlso skips reading the
                ' range when the filter is off.
                If ht("chkDDay.Checked") AndAlso Not (dat.Day >= ht("nudDDFrm.Text") And _
                    dat.Day <= ht("nudDDTo.Text")) Then Return False 'Day Date Check
                If ht("chkDMth.Checked") Then 'Month of Year Check
                    If Not (dat.Month >= ht("nudDMFrm.Text") And _
                    dat.Month <= ht("nudDMTo.Text")) Then Return False
                End If
            ElseIf ht("cboSch.Text") = "Weekly" Then
                ' Weekly uses its own day and month range fields with the same inclusive checks as
                ' Daily.
                If ht("chkWDay.Checked") AndAlso Not (dat.Day >= ht("nudWDFrm.Text") And _
                    dat.Day <= ht("nudWDTo.Text")) Then Return False 'Day Date Check
                If ht("chkWMth.Checked") Then 'Month of Year Check
                    If Not (dat.Month >= ht("nudWMFrm.Text") And _
                    dat.Month <= ht("nudWMTo.Text")) Then Return False
                End If
            ElseIf ht("cboSch.Text") = "Monthly" Then
                ' Monthly schedules are filtered only by month range.
                If ht("chkMMth.Checked") Then 'Month of Year Check
                    If Not (dat.Month >= ht("nudMMFrm.Text") And _
                    dat.Month <= ht("nudMMTo.Text")) Then Return False
                End If
            End If
            Return True
        End Function

    End Class

End Module
