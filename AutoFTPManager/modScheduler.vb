' Keeps the scheduler's task file and works out when each task runs next. The file's header line
' holds the task count, and every further line is one "?"-separated task record passed through
' CryptString. Every reader and writer opens the file through cAsyncFile in a loop that retries on
' IOException. Most of them first call CheckSchedulerFileForChange, which repairs the count, drops
' records with the wrong field count and renumbers the rest, returning True when it rewrote the
' file so that callers holding a task number return early. After a run, UpdateTaskAfterInvoke
' stamps the previous launch and asks CalcLaunches for the next one, built through GetDate,
' GetNewFollowUpLaunch and GetNewTimeStringsFromDate as "MM/dd/yyyy?hh:mm:ss?AM";
' BuildScheduleStack then sorts the selected tasks' launches and keeps the earliest in sFirstTask
' for SetTimerInterval.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions
Namespace AutoFTPManager
Module modScheduler

    ''' <summary>
    ''' The same numbers fill two fields of a task record. Field 4 selects the schedule kind, which
    ''' decides how many fields the record has and how CalcLaunches computes the next run. The last
    ''' field holds the run state, written by UpdateTaskAfterInvoke and turned from 1 into 6 by
    ''' ModifyStateString. InvokeTask also uses values 0 to 4 as the kind of thread request it
    ''' queues.
    ''' </summary>
    Public Enum SchedulerStates
        NOTINVOKED = 0
        INVOKED = 1
        COMPLETED = 2
        ABORTEDBYUSER = 3
        OTHEREXCEPTION = 4
        CONFLICTED = 5
        APPLICATIONCLOSED = 6
        LIMITOPERATION = 7
    End Enum

    ''' <summary>
    ''' Path of the task file; every open below uses it directly, so it has to be set before any
    ''' method here touches the file.
    ''' </summary>
    Public g_sTaskFileName As String
    ''' <summary>
    ''' Number of rows BuildScheduleStack has filled in sTasks; SortTasks orders only that many
    ''' rows.
    ''' </summary>
    Private g_iTaskCount As Short
    ''' <summary>
    ''' Separates fields inside a task record and also the date, time and AM/PM inside a launch
    ''' string, so one launch occupies three fields when a record is split. Several methods split on
    ''' the literal "?" instead of this constant, so the two have to stay the same character.
    ''' </summary>
    Public Const g_sTaskFileSep As String = "?"

    ''' <summary>
    ''' Working table for BuildScheduleStack, with one row per selected task and the columns profile
    ''' (field 1), field 2, next launch string and task number. It only holds data while that method
    ''' fills it, sorts it and copies row 0, after which it is set to Nothing.
    ''' </summary>
    Private sTasks(,) As String = New String(0, 0) {}
    ''' <summary>
    ''' Copy of the sorted table's row 0, the earliest pending launch, with the same four columns.
    ''' Slot 2 holds the "MM/dd/yyyy?hh:mm:ss?AM" string that SetTimerInterval parses by position,
    ''' and all slots are empty when no task is loaded.
    ''' </summary>
    Public sFirstTask(3) As String

    ''' <summary>
    ''' Interval kinds understood by GetNewFollowUpLaunch; the weekly schedule in CalcLaunches
    ''' passes C_DAY with an interval of 7.
    ''' </summary>
    Private Const C_YEAR As Integer = 0
    Private Const C_MONTH As Integer = 1
    Private Const C_WEEK As Integer = 2
    Private Const C_DAY As Integer = 3
    Private Const C_HOUR As Integer = 4
    Private Const C_MINUTE As Integer = 5
    Private Const C_SECOND As Integer = 6

    ''' <summary>
    ''' Main form whose g_iTaskEntries BuildScheduleStack writes. InvokeTask overwrites this field
    ''' on each call, setting it to Nothing when the optional form argument is left out.
    ''' </summary>
    Public g_oFrmMain As frmMain


    ''' <summary>
    ''' Queues thread work on oThreading for one profile or, with "&lt;ALL&gt;", for each entry of
    ''' the profile list, using iOperationType both as the branch and as the state handed to
    ''' ThreadAdd. Types 1 and 3 pass the profile description and skip quick-connect profiles, while
    ''' types 2 and 4 pass the raw list entries unfiltered. Values 0 and 5 to 7 queue nothing, and
    ''' no return value is assigned.
    ''' </summary>
    Public Function InvokeTask(ByRef oThreading As cThreading, ByVal iOperationType As Short, ByVal sProfileName As String, ByVal iTaskNumber As Integer, Optional ByRef oFrmMain As frmMain = Nothing)
        Try
            g_oFrmMain = oFrmMain


            Dim sProfileList() As String
            Dim iCrt As Integer

            sProfileList = GetProfileList()

            Select Case iOperationType
                Case SchedulerStates.NOTINVOKED
                    'Do nothing

                Case SchedulerStates.INVOKED
                    If sProfileName <> "<ALL>" Then
                        oThreading.ThreadAdd(SchedulerStates.INVOKED, sProfileName, iTaskNumber)
                    Else
                        ' The loops start at index 1, so slot 0 of the profile list is never
                        ' queued.
                        For iCrt = 1 To UBound(sProfileList)
                            ' The quick-connect test and ThreadAdd both receive the description
                            ' from GetProfileDescForName, not the list entry itself.
                            If Not modQuickConnect.isQuickConnectProfile(GetProfileDescForName(sProfileList(iCrt))) Then
                                oThreading.ThreadAdd(SchedulerStates.INVOKED, GetProfileDescForName(sProfileList(iCrt)), iTaskNumber)
                            End If
                        Next
                    End If

                Case SchedulerStates.COMPLETED
                    If sProfileName <> "<ALL>" Then
                        oThreading.ThreadAdd(SchedulerStates.COMPLETED, sProfileName, iTaskNumber)
                    Else
                        ' Unlike the INVOKED and ABORTEDBYUSER branches, this branch applies no
                        ' quick-connect filter and hands each list entry to ThreadAdd unchanged.
                        For iCrt = 1 To UBound(sProfileList)
                            oThreading.ThreadAdd(SchedulerStates.COMPLETED, sProfileList(iCrt), iTaskNumber)
                        Next
                    End If

                Case SchedulerStates.ABORTEDBYUSER
                    If sProfileName <> "<ALL>" Then
                        oThreading.ThreadAdd(SchedulerStates.ABORTEDBYUSER, sProfileName, iTaskNumber)
                    Else
                        For iCrt = 1 To UBound(sProfileList)
                            If Not modQuickConnect.isQuickConnectProfile(GetProfileDescForName(sProfileList(iCrt))) Then
                                oThreading.ThreadAdd(SchedulerStates.ABORTEDBYUSER, GetProfileDescForName(sProfileList(iCrt)), iTaskNumber)
                            End If
                        Next
                    End If

                Case SchedulerStates.OTHEREXCEPTION
                    If sProfileName <> "<ALL>" Then
                        oThreading.ThreadAdd(SchedulerStates.OTHEREXCEPTION, sProfileName, iTaskNumber)
                    Else
                        For iCrt = 1 To UBound(sProfileList)
                            oThreading.ThreadAdd(SchedulerStates.OTHEREXCEPTION, sProfileList(iCrt), iTaskNumber)
                        Next
                    End If
            End Select
        Catch ex As Exception
            ' Any exception is shown in a modal frmSendError carrying the module and method names.
            ' The same block repeats in most methods below, and control then leaves with the
            ' method's default return value.
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "InvokeTask"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Returns the first date in the series dtSource, dtSource plus iInterval, dtSource plus twice
    ''' iInterval and so on that lies at least two whole seconds after now. dtSource itself comes
    ''' back when it already qualifies, and iInterval has to be positive for the loop to end.
    ''' Example: with dtSource today at 09:00:00, now at 14:05:09 and C_HOUR with 1, the loop steps
    ''' through 10:00 and on to 15:00:00 and returns that.
    ''' </summary>
    Private Function GetNewFollowUpLaunch(ByVal dtSource As Date, ByVal iIntervalType As Integer, ByVal iInterval As Integer) As Date
        ' Now is rebuilt from its parts, which drops the fraction of a second so the comparison
        ' works on whole seconds.
        Dim currday As Date = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, Date.Now.Hour, Date.Now.Minute, Date.Now.Second)
        Dim runday As Date = Nothing
        runday = dtSource
        While True
            ' DateDiff gives currday minus runday in seconds; a value below -1 means runday is at
            ' least two seconds ahead, which is the only way out of the loop.
            If DateDiff(DateInterval.Second, runday, currday) < -1 Then
                Exit While
            End If
            Select Case iIntervalType
                Case C_YEAR
                    runday = DateAdd(DateInterval.Year, iInterval, runday)
                Case C_MONTH
                    ' DateAdd clamps month and year steps to the target month's last day. A run on
                    ' the 31st therefore continues on a shorter month's last day, and since each
                    ' step starts from the previous result, the series keeps that earlier day from
                    ' then on.
                    runday = DateAdd(DateInterval.Month, iInterval, runday)
                Case C_WEEK
                    runday = DateAdd(DateInterval.Day, iInterval, runday)
                Case C_DAY
                    runday = DateAdd(DateInterval.Day, iInterval, runday)
                Case C_HOUR
                    runday = DateAdd(DateInterval.Hour, iInterval, runday)
                Case C_MINUTE
                    runday = DateAdd(DateInterval.Minute, iInterval, runday)
                Case C_SECOND
                    runday = DateAdd(DateInterval.Second, iInterval, runday)
            End Select
        End While


        Return runday

    End Function

    ''' <summary>
    ''' Computes one task's next launch as "MM/dd/yyyy?hh:mm:ss?AM", or as
    ''' "NoLaunch?NoLaunch?NoLaunch" for a one-time run already in the past. iScheduleType picks the
    ''' rule: 1 once, 2 hourly, 3 daily, 4 weekly on weekday iCustomType, 5 monthly, 6 yearly, and 7
    ''' every iFrequency minutes, hours or days as iCustomType is 1, 2 or 3. sDate is expected in
    ''' dd/MM/yyyy order, and sTime is a 12-hour time ending in AM or PM, except for type 7, which
    ''' also takes 24-hour text.
    ''' </summary>
    Public Function CalcLaunches(ByVal iScheduleType As Short, ByVal sDate As String, Optional ByVal sTime As String = "", Optional ByVal iCustomType As Short = 0, Optional ByVal iFrequency As Short = 0) As String
        Dim returnStr As String = Nothing
        Dim runday As Date
        Dim strRunList() As String
        Dim RunDateTime As Date
        Dim TimeSplit() As String
        Dim strAMPM As String
        Dim timeString As String


        Try


            ' Swaps the first two parts so that GetDate, which reads the month first, receives
            ' MM/dd/yyyy. UpdateTaskAfterInvoke swaps the stored MM/dd/yyyy fields before calling,
            ' so the two swaps cancel out.
            sDate = CvrtToMnthPrfxDate(sDate)
            If sTime <> "" Then
                timeString = CvrtTo24HrCLk(sTime)
            End If

            ' Val(CStr()) only turns the Short back into a number for matching against the enum
            ' values.
            Select Case Val(CStr(iScheduleType))
                Case SchedulerStates.INVOKED
                    runday = GetDate(sDate, sTime)
                    ' A run more than one second in the past means the one-time launch is spent.
                    If DateDiff(DateInterval.Second, runday, Now) > 1 Then
                        returnStr = "NoLaunch" & g_sTaskFileSep & "NoLaunch" & g_sTaskFileSep & "NoLaunch"
                    End If
                    If returnStr = "" Then
                        returnStr = GetNewTimeStringsFromDate(runday)
                    End If

                Case SchedulerStates.COMPLETED
                    RunDateTime = GetDate(sDate, sTime)
                    ' DateDiff counts crossed unit boundaries, so the hour test is zero only when
                    ' now and the run time share a clock hour. A run time that is not ahead of now
                    ' and lies in another hour restarts from the next day with daily steps, and so
                    ' does one in the same hour at an earlier minute. Otherwise hourly steps from
                    ' the run time find the next future hour.
                    If DateDiff(DateInterval.Second, Now, RunDateTime) < 1 And DateDiff(DateInterval.Hour, Now, RunDateTime) <> 0 Then
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(RunDateTime.AddDays(1), C_DAY, 1))
                    ElseIf DateDiff(DateInterval.Minute, Now, RunDateTime) < 0 And DateDiff(DateInterval.Hour, Now, RunDateTime) = 0 Then
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(RunDateTime.AddDays(1), C_DAY, 1))
                    Else
                        ' Example: with now at 14:05:09, a run time of 14:00:00 is in the same
                        ' hour at an earlier minute and takes the branch above. A run time of
                        ' 15:00:00 lands here and is returned as it is, because it is already
                        ' ahead of now.
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(RunDateTime, C_HOUR, 1))

                    End If

                Case SchedulerStates.ABORTEDBYUSER
                    runday = GetDate(sDate, sTime)
                    ' A run less than two seconds ahead of now, or already past, restarts from the
                    ' following day. Otherwise the run time is kept, because GetNewFollowUpLaunch
                    ' returns a start that is already in the future unchanged.
                    If DateDiff(DateInterval.Second, Now, runday) < 2 Then
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday.AddDays(1), C_DAY, 1))
                    Else

                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday, C_DAY, 1))
                    End If

                Case SchedulerStates.OTHEREXCEPTION
                    runday = GetDate(sDate, sTime)
                    ' Counts the days from today to weekday iCustomType, with Sunday as 1; the
                    ' result lies in 0 to 6 when iCustomType is 1 to 7. Example: today Wednesday
                    ' (4) and iCustomType 6 give 7 - (4 - 6) = 9, reduced to 2, so the search
                    ' starts at runday plus two days.
                    Dim dayofweek As Short = CShort((7 - (Weekday(Today, FirstDayOfWeek.Sunday) - iCustomType)))
                    If dayofweek > 6 Then
                        dayofweek = CShort(dayofweek - 7)
                    End If
                    ' On the target weekday itself, the search starts a week after runday when the
                    ' current hour minus 12 exceeds the hour at the start of sTime, and at runday
                    ' otherwise. Weekly steps then carry the result past now.
                    If dayofweek = 0 Then
                        TimeSplit = sTime.Split(CChar(":"))
                        If Now.Hour - 12 > Val(TimeSplit(0)) Then
                            returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday.AddDays(7), C_DAY, 7))
                        Else
                            returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday, C_DAY, 7))
                        End If
                    Else
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday.AddDays(dayofweek), C_DAY, 7))
                    End If

                Case SchedulerStates.CONFLICTED
                    runday = GetDate(sDate, sTime)

                    ' A run date still ahead of now is kept or stepped monthly from itself, while
                    ' one already reached starts a month later; either way the monthly steps then
                    ' pass now.
                    If DateDiff(DateInterval.Second, runday, Now) < 0 Then
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday, C_MONTH, 1))
                    Else
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday.AddMonths(1), C_MONTH, 1))
                    End If

                Case SchedulerStates.APPLICATIONCLOSED
                    runday = GetDate(sDate, sTime)

                    ' Same rule as the monthly case, with yearly steps.
                    If DateDiff(DateInterval.Second, runday, Now) < 0 Then
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday, C_YEAR, 1))
                    Else
                        returnStr = GetNewTimeStringsFromDate(GetNewFollowUpLaunch(runday.AddYears(1), C_YEAR, 1))
                    End If


                Case SchedulerStates.LIMITOPERATION
                    ' Text without AM or PM is taken as a 24-hour time and rebuilt as h:mm:ss?PM
                    ' or h:mm:ss?AM. Example: 14:05:09 gives 2:05:09?PM and 12:00:00 gives
                    ' 0:00:00?PM. GetDate adds 12 to both because neither starts with "12", which
                    ' restores hours 14 and 12.
                    If sTime.IndexOf("AM") = -1 And sTime.IndexOf("PM") = -1 Then
                        strRunList = sTime.Split(CChar(":"))
                        If Val(strRunList(0)) >= 12 Then
                            strRunList(0) = CStr(Val(strRunList(0)) - 12)
                            strAMPM = "PM"
                        Else
                            sTime &= g_sTaskFileSep & "AM"
                            strAMPM = "AM"
                        End If
                        sTime = strRunList(0) & ":" & strRunList(1) & ":" & strRunList(2) & g_sTaskFileSep & strAMPM
                    End If

                    runday = GetDate(sDate, sTime)

                    ' iCustomType 1, 2 and 3 add iFrequency minutes, hours or days. When runday
                    ' plus one interval is already behind now, counted in either crossed hours or
                    ' crossed minutes, runday moves to the next day. Any other iCustomType leaves
                    ' runday alone here and matches nothing below, so the result stays Nothing.
                    Select Case iCustomType
                        Case 1
                            If DateDiff(DateInterval.Hour, Now, runday.AddMinutes(iFrequency)) < 0 Then
                                runday = DateAdd(DateInterval.Day, 1, runday)
                            Else
                                If DateDiff(DateInterval.Minute, Now, runday.AddMinutes(iFrequency)) < 0 Then
                                    runday = DateAdd(DateInterval.Day, 1, runday)
                                End If
                            End If
                        Case 2
                            If DateDiff(DateInterval.Hour, Now, runday.AddHours(iFrequency)) < 0 Then
                                runday = DateAdd(DateInterval.Day, 1, runday)
                            Else
                                If DateDiff(DateInterval.Minute, Now, runday.AddHours(iFrequency)) < 0 Then
                                    runday = DateAdd(DateInterval.Day, 1, runday)
                                End If
                            End If
                        Case 3
                            If DateDiff(DateInterval.Hour, Now, runday.AddDays(iFrequency)) < 0 Then
                                runday = DateAdd(DateInterval.Day, 1, runday)
                            Else
                                If DateDiff(DateInterval.Minute, Now, runday.AddDays(iFrequency)) < 0 Then
                                    runday = DateAdd(DateInterval.Day, 1, runday)
                                End If
                            End If
                    End Select

                    ' Compares only the hour, the minute and the day of the month with now. On the
                    ' same day, at an hour not before runday's, runday itself is next when now is
                    ' in runday's hour but before its minute; otherwise the launch is one interval
                    ' after runday. Every other case keeps runday. Example: with iCustomType 1,
                    ' iFrequency 30, runday 14:00:00 and now 14:05:09, the result is 14:30:00.
                    If Now.Hour >= runday.Hour And Now.Day = runday.Day Then
                        If Now.Hour = runday.Hour And Now.Minute < runday.Minute Then
                            Select Case iCustomType
                                Case 1
                                    returnStr = GetNewTimeStringsFromDate(runday)
                                Case 2
                                    returnStr = GetNewTimeStringsFromDate(runday)
                                Case 3
                                    returnStr = GetNewTimeStringsFromDate(runday)
                            End Select
                        Else
                            Select Case iCustomType
                                Case 1
                                    returnStr = GetNewTimeStringsFromDate(runday.AddMinutes(iFrequency))
                                Case 2
                                    returnStr = GetNewTimeStringsFromDate(runday.AddHours(iFrequency))
                                Case 3
                                    returnStr = GetNewTimeStringsFromDate(runday.AddDays(iFrequency))
                            End Select
                        End If
                    Else
                        Select Case iCustomType
                            Case 1
                                returnStr = GetNewTimeStringsFromDate(runday)
                            Case 2
                                returnStr = GetNewTimeStringsFromDate(runday)
                            Case 3
                                returnStr = GetNewTimeStringsFromDate(runday)
                        End Select
                    End If
            End Select
            ' Nothing comes back when iScheduleType matches no case, and the catch below also
            ' leaves with Nothing.
            Return returnStr
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CalcLaunches"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function


        End Try

    End Function

    ''' <summary>
    ''' Turns "HH:mm:ss" into the 12-hour task form "hh:mm:ss?AM" or "?PM", reading the hour from
    ''' the first two characters and keeping the rest as it is. Example: "14:05:09" gives
    ''' "02:05:09?PM", and "12:30:00" gives "12:30:00?PM".
    ''' </summary>
    Public Function CvrtTo12HrCLk(ByVal sTime24 As String) As String
        Try
            Dim sTime12 As String

            If Val(Microsoft.VisualBasic.Left(sTime24, 2)) > 11 Then
                If Val(Microsoft.VisualBasic.Left(sTime24, 2)) = 12 Then
                    sTime12 = Format(12, "00") & Microsoft.VisualBasic.Right(sTime24, Len(sTime24) - 2) & g_sTaskFileSep & "PM"
                Else
                    sTime12 = Format(Val(Microsoft.VisualBasic.Left(sTime24, 2)) - 12, "00") & Microsoft.VisualBasic.Right(sTime24, Len(sTime24) - 2) & g_sTaskFileSep & "PM"
                End If
            Else
                ' Hour 00 becomes "12" with AM, so half past midnight reads "12:30:00?AM".
                ' GetNewTimeStringsFromDate writes "00" instead, and the parsers here read both
                ' back as hour 0.
                If Val(Microsoft.VisualBasic.Left(sTime24, 2)) = 0 Then
                    sTime12 = Format(12, "00") & Microsoft.VisualBasic.Right(sTime24, Len(sTime24) - 2) & g_sTaskFileSep & "AM"
                Else
                    sTime12 = sTime24 & g_sTaskFileSep & "AM"
                End If
            End If
            Return sTime12
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CvrtTo12HrCLk"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Inverse of CvrtTo12HrCLk for input shaped "hh:mm:ss?AM". The last three characters are taken
    ''' as the separator and the suffix, and the minutes and seconds are sliced from the fourth
    ''' character on. 12 PM stays 12, and 12 AM becomes 00.
    ''' </summary>
    Public Function CvrtTo24HrCLk(ByVal sTime12 As String) As String
        Try
            Dim sTime24 As String

            If Microsoft.VisualBasic.Right(sTime12, 2) = "PM" Then
                If Val(Microsoft.VisualBasic.Left(sTime12, 2)) = 12 Then
                    sTime24 = Microsoft.VisualBasic.Left(sTime12, Len(sTime12) - 3)
                Else
                    ' Example: "02:05:09?PM" has length 11, so Mid from position 4 for 5
                    ' characters gives "05:09" and the result is "14:05:09".
                    sTime24 = Format(Val(CStr(CDbl(Microsoft.VisualBasic.Left(sTime12, 2)) + 12)), "00") & ":" & Microsoft.VisualBasic.Mid(sTime12, 4, Len(sTime12) - 6)
                End If
            Else
                If Val(Microsoft.VisualBasic.Left(sTime12, 2)) = 12 Then
                    sTime24 = Format(0, "00") & ":" & Microsoft.VisualBasic.Mid(sTime12, 4, Len(sTime12) - 6)
                Else
                    sTime24 = Microsoft.VisualBasic.Left(sTime12, Len(sTime12) - 3)
                End If
            End If
            Return sTime24
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CvrtTo24HrCLk"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try


    End Function


    ''' <summary>
    ''' Returns task iTaskNumber's previous-launch stamp, a single field shaped
    ''' "MM/dd/yyyy*hh:mm:ssAM" as UpdateTaskAfterInvoke writes it. The field sits at the position
    ''' set by the schedule kind in field 4, just before the three next-launch fields, and the
    ''' result is "" when CheckSchedulerFileForChange rewrote the file first.
    ''' </summary>
    Public Function GetPrevLaunch(ByVal iTaskNumber As Short) As String


        Dim sFileContent As String
        Dim cAFile As New cAsyncFile


        Dim iCrt As Short
        Dim iCheckFile As Integer
        Dim iTryNumber As Integer
        Dim bIsFileOpen As Boolean

        Dim sTaskArray() As String


        Try

            ' A rewrite can drop or renumber records, so the requested number may no longer name
            ' the same task; the method therefore gives up instead of reading.
            If CheckSchedulerFileForChange() Then
                GetPrevLaunch = ""
                Exit Function
            End If

            bIsFileOpen = False
            ' Retries the open with no delay until it succeeds, so this call waits for as long as
            ' another handle keeps the file locked.
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            ' The header line is read only to move past it; the loop then reads up to and
            ' including record iTaskNumber, counting from 1.
            sFileContent = CryptString(cAFile.ReadLine, False)

            For iCrt = 1 To iTaskNumber
                sFileContent = CryptString(cAFile.ReadLine, False)
            Next
            cAFile.Close()
            sTaskArray = Split(sFileContent, g_sTaskFileSep)

            ' The previous-launch field sits at index 8, 5, 7, 6, 6, 7 and 7 for kinds 1 to 7; an
            ' unknown kind leaves the result Nothing.
            Select Case Val(sTaskArray(4))
                Case SchedulerStates.INVOKED
                    GetPrevLaunch = sTaskArray(8)

                Case SchedulerStates.COMPLETED
                    GetPrevLaunch = sTaskArray(5)

                Case SchedulerStates.ABORTEDBYUSER
                    GetPrevLaunch = sTaskArray(7)

                Case SchedulerStates.OTHEREXCEPTION
                    GetPrevLaunch = sTaskArray(6)

                Case SchedulerStates.CONFLICTED
                    GetPrevLaunch = sTaskArray(6)

                Case SchedulerStates.APPLICATIONCLOSED
                    GetPrevLaunch = sTaskArray(7)

                Case SchedulerStates.LIMITOPERATION
                    GetPrevLaunch = sTaskArray(7)
            End Select


        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "GetPrevLaunch"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()

        End Try
    End Function
    ''' <summary>
    ''' Returns task iTaskNumber's next launch as "MM/dd/yyyy?hh:mm:ss?AM", rejoined from the three
    ''' fields after the previous-launch stamp. The result is "" after a repair rewrite, and a spent
    ''' one-time task yields the single word "NoLaunch".
    ''' </summary>
    Public Function GetFollowUpLaunch(ByVal iTaskNumber As Short) As String

        Dim sFileContent As String
        Dim cAFile As New cAsyncFile

        Dim iCrt As Short
        Dim iCheckFile As Integer
        Dim iTryNumber As Integer
        Dim bIsFileOpen As Boolean

        Dim sTaskArray() As String


        Try

            If CheckSchedulerFileForChange() Then
                GetFollowUpLaunch = ""
                Exit Function
            End If
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            sFileContent = CryptString(cAFile.ReadLine, False)

            For iCrt = 1 To iTaskNumber
                sFileContent = CryptString(cAFile.ReadLine, False)
            Next
            cAFile.Close()
            sTaskArray = Split(sFileContent, g_sTaskFileSep)

            Select Case Val(sTaskArray(4))
                Case SchedulerStates.INVOKED

                    ' Kind 1 keeps its next launch in fields 9 to 11; for kinds 2 to 7 the three
                    ' fields start at 6, 8, 7, 7, 8 and 8.
                    If sTaskArray(9) <> "NoLaunch" Then
                        GetFollowUpLaunch = sTaskArray(9) & g_sTaskFileSep & sTaskArray(10) & g_sTaskFileSep & sTaskArray(11)
                    Else
                        GetFollowUpLaunch = sTaskArray(9)
                    End If

                Case SchedulerStates.COMPLETED
                    GetFollowUpLaunch = sTaskArray(6) & g_sTaskFileSep & sTaskArray(7) & g_sTaskFileSep & sTaskArray(8)

                Case SchedulerStates.ABORTEDBYUSER
                    GetFollowUpLaunch = sTaskArray(8) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)

                Case SchedulerStates.OTHEREXCEPTION
                    GetFollowUpLaunch = sTaskArray(7) & g_sTaskFileSep & sTaskArray(8) & g_sTaskFileSep & sTaskArray(9)

                Case SchedulerStates.CONFLICTED
                    GetFollowUpLaunch = sTaskArray(7) & g_sTaskFileSep & sTaskArray(8) & g_sTaskFileSep & sTaskArray(9)

                Case SchedulerStates.APPLICATIONCLOSED
                    GetFollowUpLaunch = sTaskArray(8) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)

                Case SchedulerStates.LIMITOPERATION
                    GetFollowUpLaunch = sTaskArray(8) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)
            End Select


        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "GetFollowUpLaunch"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try
    End Function

    ''' <summary>
    ''' Rewrites record iTaskNumber after a run and appends sAction as its new last field, the state
    ''' that GetStateString reads. With bInvoked False the record gets a fresh previous-launch stamp
    ''' and a next launch from CalcLaunches; with bInvoked True only the old state field is
    ''' replaced. bToBeIgnored keeps the old previous-launch stamp instead of stamping the current
    ''' time. The method leaves early with False when the file was rewritten first or the number
    ''' exceeds the count.
    ''' </summary>
    Public Function UpdateTaskAfterInvoke(ByVal bToBeIgnored As Boolean, ByVal iTaskNumber As Short, ByVal sAction As String, Optional ByVal bInvoked As Boolean = False) As Boolean

        Dim sFileContent As String
        Dim cAFile As New cAsyncFile
        Dim sNewTaskString As String

        Dim iCrt As Short
        Dim iCheckFile As Short
        Dim iTryNumber As Integer
        Dim bIsFileOpen As Boolean

        Dim sTaskContent() As String
        Dim sFirstLine As String
        Dim sTaskFileContent() As String
        Dim sTaskFileContentCopy() As String

        Dim sStateString As String
        Dim sFrmStamp As String
        Dim sToStamp As String
        Dim sCurrentTime12 As String
        Dim sArr() As String
        Dim sNewStamp As String
        Dim sFileContTemp As String
        Dim sTaskContent2() As String

        Try

            sNewTaskString = ""
            If CheckSchedulerFileForChange() Then
                UpdateTaskAfterInvoke = False
                Exit Function
            End If

            bIsFileOpen = False

            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            sFirstLine = CryptString(cAFile.ReadLine, False)
            ' A number above the header count would read past the last record, so the call leaves
            ' before touching anything.
            If Val(sFirstLine) < iTaskNumber Then
                cAFile.Close()
                UpdateTaskAfterInvoke = False
                Exit Function
            End If

            For iCrt = 1 To Val(CStr(iTaskNumber))
                sStateString = CryptString(cAFile.ReadLine, False)
            Next

            cAFile.Close()

            sTaskContent = Split(sStateString, g_sTaskFileSep)

            ' Builds the current time as "HH:mm:ss" and turns it into 12-hour form; keeping the
            ' first 8 and last 2 characters then drops the separator, so "02:05:09?PM" becomes
            ' "02:05:09PM".
            sArr = New String() {Format(Hour(Now), "00"), ":", Format(Minute(Now), "00"), ":", Format(Second(Now), "00")}
            sCurrentTime12 = CvrtTo12HrCLk(Join(sArr, ""))
            sCurrentTime12 = Microsoft.VisualBasic.Left(sCurrentTime12, 8) & Microsoft.VisualBasic.Right(sCurrentTime12, 2)

            If bToBeIgnored Then
                sFrmStamp = GetPrevLaunch(CShort(iTaskNumber))
            Else
                ' Format replaces "/" with the culture's date separator, so on cultures that use
                ' another character it is mapped back to "/" before the "*" and the time are
                ' added. Example result: "MM/dd/yyyy*02:05:09PM".
                sFrmStamp = Format(Today, "MM/dd/yyyy")
                If sFrmStamp.IndexOf("/") = -1 Then
                    sFrmStamp = sFrmStamp.Replace(DateTimeFormatInfo.CurrentInfo.DateSeparator.ToString, "/")
                End If
                sFrmStamp = sFrmStamp & "*" & sCurrentTime12
            End If
            ' Each kind keeps the fields before its previous-launch stamp, then adds the stamp and
            ' the three next-launch fields. That gives 12, 9, 11, 10, 10, 11 and 11 fields for
            ' kinds 1 to 7, one short of the count CheckSchedulerFileForChange demands until
            ' sAction is appended below.
            If Not bInvoked Then
                Select Case sTaskContent(4)
                    Case SchedulerStates.INVOKED
                        For iCrt = 0 To 7
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' A one-time task is marked spent by writing "NoLaunch" into all three
                        ' next-launch fields, and BuildScheduleStack then skips it.
                        sNewTaskString = sNewTaskString & g_sTaskFileSep & sFrmStamp & g_sTaskFileSep & "NoLaunch" & g_sTaskFileSep & "NoLaunch" & g_sTaskFileSep & "NoLaunch"
                    Case SchedulerStates.COMPLETED
                        For iCrt = 0 To 4
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The hourly kind passes the date of its stored next launch with the
                        ' current time, not the stored time. The date goes through
                        ' CvrtToMnthPrfxDate because CalcLaunches swaps it back.
                        sToStamp = CalcLaunches(SchedulerStates.COMPLETED, CvrtToMnthPrfxDate(sTaskContent(6)), sCurrentTime12)
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")
                    Case SchedulerStates.ABORTEDBYUSER
                        For iCrt = 0 To 6
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The daily kind passes its stored next-launch time together with the
                        ' separator before AM/PM.
                        sToStamp = CalcLaunches(SchedulerStates.ABORTEDBYUSER, CvrtToMnthPrfxDate(sTaskContent(8)), sTaskContent(9) & g_sTaskFileSep & sTaskContent(10))
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")
                    Case SchedulerStates.OTHEREXCEPTION
                        For iCrt = 0 To 5
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The weekly kind's weekday number in field 5 becomes iCustomType for the
                        ' weekday arithmetic.
                        sToStamp = CalcLaunches(SchedulerStates.OTHEREXCEPTION, CvrtToMnthPrfxDate(sTaskContent(7)), sCurrentTime12, CShort(Val(sTaskContent(5))))
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")
                    Case SchedulerStates.CONFLICTED
                        For iCrt = 0 To 5
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The monthly kind starts from today's date in dd/MM/yyyy order, which
                        ' CalcLaunches swaps to MM/dd/yyyy, combined with the current time.
                        sToStamp = CalcLaunches(SchedulerStates.CONFLICTED, Format(Now, "dd/MM/yyyy"), sCurrentTime12)
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")

                    Case SchedulerStates.APPLICATIONCLOSED
                        For iCrt = 0 To 6
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The yearly kind keeps its stored next-launch date but takes the current
                        ' time.
                        sToStamp = CalcLaunches(SchedulerStates.APPLICATIONCLOSED, CvrtToMnthPrfxDate(sTaskContent(8)), sCurrentTime12)
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")

                    Case SchedulerStates.LIMITOPERATION
                        For iCrt = 0 To 6
                            If sNewTaskString <> "" Then
                                sNewTaskString = sNewTaskString & g_sTaskFileSep & sTaskContent(iCrt)
                            Else
                                sNewTaskString = sTaskContent(iCrt)
                            End If
                        Next
                        ' The interval kind passes its stored time, field 5 as the unit (1
                        ' minutes, 2 hours, 3 days) and field 6 as the count.
                        sToStamp = CalcLaunches(SchedulerStates.LIMITOPERATION, CvrtToMnthPrfxDate(sTaskContent(8)), sTaskContent(9) & g_sTaskFileSep & sTaskContent(10), CShort(Val(sTaskContent(5))), CShort(Val(sTaskContent(6))))
                        sArr = New String() {sNewTaskString, g_sTaskFileSep, sFrmStamp, g_sTaskFileSep, sToStamp}
                        sNewTaskString = Join(sArr, "")
                    Case Else
                        'Do nothing
                End Select
            Else
                ' Copies every field except the last, trimmed, so appending sAction replaces only
                ' the state.
                For iCrt = LBound(sTaskContent) To UBound(sTaskContent) - 1
                    If sNewTaskString <> "" Then
                        sNewTaskString = sNewTaskString & g_sTaskFileSep & Trim(sTaskContent(iCrt))
                    Else
                        sNewTaskString = Trim(sTaskContent(iCrt))
                    End If
                Next
            End If
            bIsFileOpen = False

            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            ' The whole file is read again because the first read stopped at the target record,
            ' and all other records have to be written back unchanged around the new one.
            sFirstLine = CryptString(cAFile.ReadLine, False)
            ReDim sTaskFileContent(CInt(Val(sFirstLine)))

            For iCrt = 1 To CShort(Val(sFirstLine))
                sTaskFileContent(iCrt) = CryptString(cAFile.ReadLine, False)
            Next
            cAFile.Close()


            'Try to open file and modify it
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        ' Create truncates the file, so from here until Close the file holds only
                        ' what has been written so far.
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            cAFile.PrintLine(CryptString(sFirstLine, True))
            For iCrt = 1 To iTaskNumber - 1
                cAFile.PrintLine(CryptString(sTaskFileContent(iCrt), True))
            Next
            ' The rebuilt record plus sAction goes in the record's old place, which leaves every
            ' task number and the header count as they were.
            cAFile.PrintLine(CryptString(LTrim(sNewTaskString) & g_sTaskFileSep & sAction, True))

            sTaskContent2 = Split(sNewTaskString, g_sTaskFileSep)

            For iCrt = iTaskNumber + 1 To Val(sFirstLine)
                cAFile.PrintLine(CryptString(sTaskFileContent(iCrt), True))
            Next


            cAFile.Close()
            ' Receives the record's fields without sAction, split again from the rebuilt line.
            RemoveBackupFromActivatedProfile(sTaskContent2)
        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "UpdateTaskAfterInvoke"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try


    End Function

    ''' <summary>
    ''' Rebuilds the launch table from the file. The header count is published to g_oFrmMain, which
    ''' therefore has to have been set by an earlier InvokeTask call.
    ''' </summary>
    Public Sub BuildScheduleStack(ByVal oTimer As System.Timers.Timer)

        Dim sFileContent As String
        Dim cAFile As New cAsyncFile

        Dim iCrt As Short
        Dim iCheckFile As Integer
        Dim iTryNumber As Integer
        Dim bIsFileOpen As Boolean

        Dim sTaskArray() As String
        Dim bAddTask As Boolean

        Dim iTaskCount As Short


        Try

            ' The result is not needed here, because all records are read in order rather than one
            ' by number.
            CheckSchedulerFileForChange() 'see function
            'Check file consistency before anything !!!

            bAddTask = True
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            sFileContent = CryptString(cAFile.ReadLine, False)
            iTaskCount = CShort(Val(sFileContent))

            g_oFrmMain.g_iTaskEntries = iTaskCount
            ' The timer runs only while the header reports tasks; a count of zero stops it until a
            ' later build finds some.
            If iTaskCount = 0 Then
                oTimer.Enabled = False
            Else
                oTimer.Enabled = True
            End If


            g_iTaskCount = 0
            If iTaskCount < 1 Then
                cAFile.Close()
                ' With no tasks, sFirstTask is emptied so that SetTimerInterval falls back to
                ' 60000.
                ReDim sFirstTask(3)
                Exit Sub
            Else
                ' The array has one row more than the count, so even when every record is added
                ' each row index used stays inside it.
                ReDim sTasks(iTaskCount, 3)
            End If

            For iCrt = 1 To iTaskCount
                bAddTask = True
                sFileContent = CryptString(cAFile.ReadLine, False)
                sTaskArray = Split(sFileContent, g_sTaskFileSep)
                'Check 'Is Selected ?' flag
                If sTaskArray(3) = "0" Then
                    bAddTask = False
                End If
                ' Records whose field 3 is "0" are left out of the table.
                If bAddTask Then
                    Select Case sTaskArray(4)
                        Case SchedulerStates.INVOKED
                            ' A spent one-time task ("NoLaunch") gets no row.
                            If sTaskArray(9) <> "NoLaunch" Then
                                sTasks(g_iTaskCount, 0) = sTaskArray(1)
                                sTasks(g_iTaskCount, 1) = sTaskArray(2)
                                ' Each row holds the launch as date, time and AM/PM joined by the
                                ' separator; ConvertDate passes the date through unchanged.
                                sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(9)) & g_sTaskFileSep & sTaskArray(10) & g_sTaskFileSep & sTaskArray(11)
                                ' Str puts a leading space before a positive number, so record 3
                                ' is stored as " 3".
                                sTasks(g_iTaskCount, 3) = Str(iCrt)
                                g_iTaskCount = CShort(g_iTaskCount + 1)
                            End If

                        Case SchedulerStates.COMPLETED
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(6)) & g_sTaskFileSep & sTaskArray(7) & g_sTaskFileSep & sTaskArray(8)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                        Case SchedulerStates.ABORTEDBYUSER
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(8)) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                        Case SchedulerStates.OTHEREXCEPTION
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(7)) & g_sTaskFileSep & sTaskArray(8) & g_sTaskFileSep & sTaskArray(9)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                        Case SchedulerStates.CONFLICTED
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(7)) & g_sTaskFileSep & sTaskArray(8) & g_sTaskFileSep & sTaskArray(9)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                        Case SchedulerStates.APPLICATIONCLOSED
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(8)) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                        Case SchedulerStates.LIMITOPERATION
                            sTasks(g_iTaskCount, 0) = sTaskArray(1)
                            sTasks(g_iTaskCount, 1) = sTaskArray(2)
                            sTasks(g_iTaskCount, 2) = ConvertDate(sTaskArray(8)) & g_sTaskFileSep & sTaskArray(9) & g_sTaskFileSep & sTaskArray(10)
                            sTasks(g_iTaskCount, 3) = Str(iCrt)
                            g_iTaskCount = CShort(g_iTaskCount + 1)
                    End Select
                End If

            Next

            cAFile.Close()
            ' After sorting, row 0 holds the earliest launch. If every record was skipped, row 0
            ' was never filled and sFirstTask gets Nothing, which compares equal to "" in
            ' SetTimerInterval.
            SortTasks()

            ReDim sFirstTask(3)
            sFirstTask(0) = sTasks(0, 0)
            sFirstTask(1) = sTasks(0, 1)
            sFirstTask(2) = sTasks(0, 2)
            sFirstTask(3) = sTasks(0, 3)
            ' Discarding the table here means SortTasks only has data while this method is between
            ' filling and copying.
            sTasks = Nothing

        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "BuildScheduleStack"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Orders rows 0 to g_iTaskCount - 1 of sTasks by the launch in column 2, moving whole rows.
    ''' Both loops run over the full range, and a pair is swapped whenever the second row's launch
    ''' is later than the first's; after the outer pass ends this leaves the rows in ascending
    ''' order, earliest first.
    ''' </summary>
    Public Sub SortTasks()
        '  This function sort array by row

        Dim d1 As Date
        Dim d2 As Date

        Dim iCrt1 As Short
        Dim iCrt2 As Short

        Dim sRowCache(,) As String

        Try
            ReDim sRowCache(0, 3)

            For iCrt1 = 0 To g_iTaskCount - 1
                For iCrt2 = 0 To g_iTaskCount - 1
                    Try
                        ' If a launch fails to parse, d1 and d2 keep their values from the
                        ' previous comparison (Date's default before any success), and the row is
                        ' ordered by those values.
                        d1 = GetDateForSortFromString(sTasks(iCrt1, 2))
                        d2 = GetDateForSortFromString(sTasks(iCrt2, 2))
                    Catch ex As Exception

                    End Try
                    If DateDiff(DateInterval.Second, d1, d2) > 0 Then

                        sRowCache(0, 0) = sTasks(iCrt1, 0)
                        sRowCache(0, 1) = sTasks(iCrt1, 1)
                        sRowCache(0, 2) = sTasks(iCrt1, 2)
                        sRowCache(0, 3) = sTasks(iCrt1, 3)

                        sTasks(iCrt1, 0) = sTasks(iCrt2, 0)
                        sTasks(iCrt1, 1) = sTasks(iCrt2, 1)
                        sTasks(iCrt1, 2) = sTasks(iCrt2, 2)
                        sTasks(iCrt1, 3) = sTasks(iCrt2, 3)

                        sTasks(iCrt2, 0) = sRowCache(0, 0)
                        sTasks(iCrt2, 1) = sRowCache(0, 1)
                        sTasks(iCrt2, 2) = sRowCache(0, 2)
                        sTasks(iCrt2, 3) = sRowCache(0, 3)


                    End If
                Next
            Next


        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "SortTasks"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Returns sDate unchanged, so stored dates enter the table in their file order, MM/dd/yyyy.
    ''' </summary>
    Private Function ConvertDate(ByVal sDate As String) As String
        Try
            ConvertDate = sDate

        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "ConvertDate"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Returns the milliseconds until the timer should fire next, based on sFirstTask(2). A launch
    ''' due within the next minute, or one passed less than a minute ago, gets one second more than
    ''' the distance in seconds; anything else gets 60000. Errors also give 60000.
    ''' </summary>
    Public Function SetTimerInterval() As Integer

        Dim nextInvoke As Date
        Dim NowTime As Date
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDay As Integer
        Dim iHour As Integer
        Dim iMinute As Integer
        Dim iSecond As Integer

        Try
            ' Empty or Nothing means there is no pending launch.
            If sFirstTask(2) = "" Then
                SetTimerInterval = 60000
                Exit Function
            End If
            ' Reads the fixed positions of "MM/dd/yyyy?hh:mm:ss?AM": month at 1, day at 4, year at
            ' 7, hour at 12, minute at 15, second at 18 and AM/PM at 21. These positions only hold
            ' for the zero-padded form that GetNewTimeStringsFromDate writes.
            iYear = CInt(Val(Mid(sFirstTask(2), 7, 4)))
            iMonth = CInt(Val(Mid(sFirstTask(2), 1, 2)))
            iDay = CInt(Val(Mid(sFirstTask(2), 4, 2)))

            ' AM hours 12 and 00 both become 0; PM hour 12 stays 12, and PM hours 1 to 11 become
            ' 13 to 23.
            If Mid(sFirstTask(2), 21, 2) = "AM" Then
                iHour = CInt(Val(Mid(sFirstTask(2), 12, 2))) Mod 12
                iMinute = CInt(Val(Mid(sFirstTask(2), 15, 2)))
                iSecond = CInt(Val(Mid(sFirstTask(2), 18, 2)))
            Else
                If CDbl(Val(Mid(sFirstTask(2), 12, 2))) + 12 = 24 Then
                    iHour = 12
                Else
                    iHour = CInt(CDbl(Val(Mid(sFirstTask(2), 12, 2))) + 12)
                End If
                iMinute = CInt(Val(Mid(sFirstTask(2), 15, 2)))
                iSecond = CInt(Val(Mid(sFirstTask(2), 18, 2)))
            End If

            nextInvoke = New DateTime(iYear, iMonth, iDay, iHour, iMinute, iSecond)
            NowTime = Now
            ' The difference is now minus the launch, in seconds. Example: a launch at 14:05:00
            ' with now at 14:05:09 gives 9, so the timer waits 10000 ms.
            If DateDiff(DateInterval.Second, nextInvoke, NowTime) < 60 And DateDiff(DateInterval.Second, nextInvoke, NowTime) > 0 Then
                SetTimerInterval = CInt(((DateDiff(DateInterval.Second, nextInvoke, NowTime) + 1) * 1000))
            ElseIf DateDiff(DateInterval.Second, nextInvoke, NowTime) < 0 And (Math.Abs(DateDiff(DateInterval.Second, nextInvoke, NowTime)) * 1000) < 60000 Then
                SetTimerInterval = CInt(((Math.Abs(DateDiff(DateInterval.Second, nextInvoke, NowTime)) + 1) * 1000))
            Else
                SetTimerInterval = 60000
            End If
            If SetTimerInterval < 2 Then
                SetTimerInterval = 2000
            End If
        Catch ex As Exception
            SetTimerInterval = 60000
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Combines today's date with the current time through a 12-hour string and CDate, so the
    ''' result depends on how the current culture parses that string. The task separators, before
    ''' the time and before AM/PM, are read as spaces.
    ''' </summary>
    Public Function GetNow() As Date
        Try
            Dim sAMPM As String = CvrtTo12HrCLk(Format(TimeOfDay.Hour, "00") & ":" & Format(TimeOfDay.Minute, "") & ":" & Format(TimeOfDay.Second, ""))
            Return CDate((DateSerial(Year(Today), Month(Today), Microsoft.VisualBasic.Day(Today)) & g_sTaskFileSep & sAMPM).Replace(g_sTaskFileSep, " "))
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "GetNow"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Removes record iTaskNumber, writes the header as the count minus one, and renumbers the
    ''' records after it so that field 0 stays equal to each record's position. Example: deleting
    ''' record 2 of 4 writes header 3, record 1 as it is, record 3 as "2?..." and record 4 as
    ''' "3?...".
    ''' </summary>
    Public Function DeleteTask(ByVal iTaskNumber As Short) As Boolean

        Dim iNbTasks As Short
        Dim iCrt As Short
        Dim iCheckFile As Short

        Dim sFileContent As String
        Dim sFileContentTasks() As String
        Dim sCurrentTask() As String
        Dim cAFile As New cAsyncFile

        Dim iCrt2 As Short
        Dim iCrt3 As Short

        Dim bIsFileOpen As Boolean

        Try
            ' After a repair rewrite the number may point elsewhere, so nothing is deleted.
            If CheckSchedulerFileForChange() Then
                DeleteTask = False
                Exit Function
            End If
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            sFileContent = CryptString(cAFile.ReadLine, False)
            iNbTasks = CShort(Val(sFileContent))
            If iNbTasks > 0 Then
                ' Leaves room for up to two lines beyond the header count, filled from index 1
                ' until the end of the file; the rewrite below uses only the first count entries.
                ReDim sFileContentTasks(iNbTasks + 2)
                iCrt = 1
                Do Until cAFile.EOF
                    sFileContent = CryptString(cAFile.ReadLine, False)
                    sFileContentTasks(iCrt) = sFileContent
                    iCrt = CShort(iCrt + 1)
                Loop
            End If
            cAFile.Close()

            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            ' Trim removes the leading space that Str adds.
            cAFile.PrintLine(CryptString(Trim(Str(iNbTasks - 1)), True))
            For iCrt = 1 To iTaskNumber - 1
                cAFile.PrintLine(CryptString(sFileContentTasks(iCrt), True))
            Next
            ' Each later record's first field is replaced by its new position, and the remaining
            ' fields are copied back with the separator.
            For iCrt = iTaskNumber + 1 To iNbTasks
                sCurrentTask = Split(sFileContentTasks(iCrt), g_sTaskFileSep)
                sFileContentTasks(iCrt) = Trim(Str(iCrt - 1))

                For iCrt3 = LBound(sCurrentTask) + 1 To UBound(sCurrentTask)
                    sFileContentTasks(iCrt) = sFileContentTasks(iCrt) & g_sTaskFileSep & sCurrentTask(iCrt3)
                Next
                cAFile.PrintLine(CryptString(sFileContentTasks(iCrt), True))
            Next

            cAFile.Close()

        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "deleteTask"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try

    End Function
    ''' <summary>
    ''' Swaps the first two three-character parts and keeps the last four characters, which turns
    ''' dd/MM/yyyy into MM/dd/yyyy and back again; it assumes a two-digit day and month. Example:
    ''' "DD/MM/YYYY" becomes "MM/DD/YYYY".
    ''' </summary>
    Public Function CvrtToMnthPrfxDate(ByVal sDate As String) As Object
        Try

            CvrtToMnthPrfxDate = Mid(sDate, 4, 3) & Left(sDate, 3) & Right(sDate, 4)
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CvrtToMnthPrfxDate"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try


    End Function

    ''' <summary>
    ''' Performs the same swap but keeps everything after the first six characters, so a time that
    ''' follows the date survives.
    ''' </summary>
    Public Function CvrtToMnthPrfxDateTime(ByVal sDate As String) As Object
        Try


            CvrtToMnthPrfxDateTime = Mid(sDate, 4, 3) & Left(sDate, 3) & Right(sDate, Len(sDate) - 6)


        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CvrtToMnthPrfxDateTime"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Deletes every task tied to profile sProfileName. A record whose field 2 is not "2" matches
    ''' when field 1 equals the name. A record with "2" holds a backup label in field 1, and it
    ''' matches when the profile name that clsBackupFileHandling returns for
    ''' GetRealBackUpLabel(field 1) equals GetProfileNameForDesc(sProfileName). Matches are
    ''' collected first and then deleted one by one through DeleteTask.
    ''' </summary>
    Public Function DeleteTasksByProfile(ByVal sProfileName As String)

        Dim iNbTasks As Short
        Dim iCrt As Short
        Dim iCheckFile As Short

        Dim sFileContent As String
        Dim sFileContentTasks() As String
        Dim sCurrentTask() As String
        Dim cAFile As New cAsyncFile

        Dim iCrt2 As Short
        Dim iCrt3 As Short

        Dim bIsFileOpen As Boolean
        Dim aTaskToDelete() As Short
        Dim iCountOfPreDeletedTask As Short
        Dim ObjbackupIO As New clsBackupFileHandling

        Try

            CheckSchedulerFileForChange()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    Do
                        iCheckFile = CShort(FreeFile())
                        cAFile.Open(g_sTaskFileName, FileMode.Open)
                        bIsFileOpen = True
                        Exit Do
                    Loop
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            sFileContent = CryptString(cAFile.ReadLine(), False)
            iNbTasks = CShort(Val(sFileContent))
            If iNbTasks > 0 Then
                ReDim sFileContentTasks(iNbTasks + 2)
                iCrt = 1
                Do Until cAFile.EOF
                    sFileContent = CryptString(cAFile.ReadLine(), False)
                    sFileContentTasks(iCrt) = sFileContent
                    ' find the profile name and put in the array
                    sCurrentTask = Split(sFileContentTasks(iCrt), g_sTaskFileSep)
                    If sCurrentTask(2) <> "2" Then
                        If sCurrentTask(1) = sProfileName Then
                            If aTaskToDelete Is Nothing Then
                                ReDim aTaskToDelete(0)
                            Else
                                ReDim Preserve aTaskToDelete(UBound(aTaskToDelete) + 1)
                            End If
                            aTaskToDelete(UBound(aTaskToDelete)) = iCrt
                        End If
                    Else
                        If ObjbackupIO.getProfileName(GetRealBackUpLabel(sCurrentTask(1))) = GetProfileNameForDesc(sProfileName) Then
                            If aTaskToDelete Is Nothing Then
                                ReDim aTaskToDelete(0)
                            Else
                                ReDim Preserve aTaskToDelete(UBound(aTaskToDelete) + 1)
                            End If
                            aTaskToDelete(UBound(aTaskToDelete)) = iCrt
                        End If
                    End If
                    iCrt = CShort(iCrt + 1)
                Loop

            End If
            cAFile.Close()
            iCountOfPreDeletedTask = 0
            If aTaskToDelete Is Nothing Then
            Else
                For iCrt = 0 To UBound(aTaskToDelete)
                    ' Each DeleteTask call shifts later records up by one, so the number of
                    ' earlier deletions is subtracted. Example: matches 2 and 5 become
                    ' DeleteTask(2) and then DeleteTask(4).
                    DeleteTask(CShort(aTaskToDelete(iCrt) - iCountOfPreDeletedTask))
                    iCountOfPreDeletedTask = CShort(iCountOfPreDeletedTask + 1)
                Next
            End If
            ' The backup file is closed on both the normal path and the error path.
            ObjbackupIO.closeBackupFile()

        Catch ex As Exception
            ObjbackupIO.closeBackupFile()
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "DeleteTasksByProfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try

    End Function
    ''' <summary>
    ''' Replaces every "#" in the label with the task separator. Example: "a#b#c" becomes "a?b?c",
    ''' and a label without "#" is returned as it is.
    ''' </summary>
    Public Function GetRealBackUpLabel(ByVal sLabelWithHash As String) As String

        Try
            Dim iCrt As Short
            Dim sLabel As String
            Dim aSplit() As String

            aSplit = Split(sLabelWithHash, "#")
            For iCrt = LBound(aSplit) To (UBound(aSplit) - 1)
                sLabel = sLabel & aSplit(iCrt) & g_sTaskFileSep
            Next
            sLabel = sLabel & aSplit(UBound(aSplit))
            Return sLabel
        Catch ex As Exception
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "GetRealBackUpLabel"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()

        End Try

    End Function
    ''' <summary>
    ''' Checks and repairs the task file in successive passes, each of which reopens it, and returns
    ''' True when a pass changed the file. A missing or empty file is created with header 0, and a
    ''' header that is not a number is rewritten. A header that differs from the count of non-empty
    ''' lines is corrected and blank lines are dropped. Records with too few fields, or with the
    ''' wrong count for their kind, are removed, and records whose field 0 differs from their
    ''' position are renumbered.
    ''' </summary>
    Public Function CheckSchedulerFileForChange() As Boolean

        Dim SearchTaskType As String
        Dim bCheckForCorruption As Boolean
        Dim ReformRequired As Boolean

        Dim iFileSize As Integer
        Dim SearchTaskBuffer As String()
        Dim cAFile As New cAsyncFile

        Dim iTaskCount2 As Integer
        Dim iTaskCount3 As Integer
        Dim iCrt As Integer
        Dim iCrt2 As Integer
        Dim iCrt3 As Integer
        Dim bIsLineMal As Boolean

        Dim aDroppedLines() As Integer
        Dim temparray() As String
        Dim bDropLine As Boolean
        Dim iScheduleType As Double
        Dim bIsFileOpen As Boolean
        Dim iCheckFile As Integer
        Dim iCrtLine As Integer

        CheckSchedulerFileForChange = False

        Try

            iFileSize = -1
            iCheckFile = FreeFile()

            ' A missing file is created holding only the header "0", written through CryptString.
            If Not System.IO.File.Exists(g_sTaskFileName) Then
                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                cAFile.PrintLine(CryptString("0", True))
                cAFile.Close()
                CheckSchedulerFileForChange = True
            End If


            iCheckFile = FreeFile()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    iCheckFile = FreeFile()
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            ' An empty file, or one whose header reads back as "", is reset the same way.
            If Not cAFile.EOF Then
                SearchTaskType = CryptString(cAFile.ReadLine(), False)
                If SearchTaskType = "" Then
                    cAFile.Close()
                    iCheckFile = FreeFile()

                    bIsFileOpen = False
                    While Not bIsFileOpen
                        Try
                            iCheckFile = FreeFile()
                            cAFile.Open(g_sTaskFileName, FileMode.Create)
                            bIsFileOpen = True
                        Catch ex As IOException
                            bIsFileOpen = False
                        End Try
                    End While
                    cAFile.PrintLine(CryptString("0", True))
                    cAFile.Close()
                    CheckSchedulerFileForChange = True
                End If
            Else
                cAFile.Close()
                iCheckFile = FreeFile()

                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                cAFile.PrintLine(CryptString("0", True))
                cAFile.Close()
                CheckSchedulerFileForChange = True

            End If

            cAFile.Close()

            iCheckFile = FreeFile()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    iCheckFile = FreeFile()
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            SearchTaskType = CryptString(cAFile.ReadLine(), False)

            ' When the header is not a number, the remaining lines are kept and a header one above
            ' their count is written. This pass does not set the result; the count check that
            ' follows finds the mismatch, rewrites the header to the real count and sets the
            ' result.
            If Not IsNumeric(SearchTaskType) Then
                iFileSize = 0
                While Not cAFile.EOF
                    If SearchTaskBuffer Is Nothing Then
                        ReDim SearchTaskBuffer(0)
                    Else
                        ReDim Preserve SearchTaskBuffer(UBound(SearchTaskBuffer) + 1)
                    End If

                    SearchTaskType = CryptString(cAFile.ReadLine(), False)
                    SearchTaskBuffer(UBound(SearchTaskBuffer)) = SearchTaskType
                    iFileSize = iFileSize + 1
                End While
                cAFile.Close()

                iCheckFile = FreeFile()
                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                cAFile.PrintLine(CryptString(Trim(Str(iFileSize + 1)), True))
                If Not SearchTaskBuffer Is Nothing Then
                    For iCrt2 = 0 To UBound(SearchTaskBuffer)
                        cAFile.PrintLine(CryptString(SearchTaskBuffer(iCrt2), True))
                    Next
                End If
            End If

            iFileSize = -1

            SearchTaskBuffer = Nothing
            cAFile.Close()
            'Start: Check if running tasks are in the file
            iCheckFile = FreeFile()

            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    iCheckFile = FreeFile()
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            SearchTaskType = CryptString(cAFile.ReadLine(), False)

            iFileSize = CInt(Val(SearchTaskType))
            iCrtLine = 0
            ' Only non-empty lines are counted and kept, so a rewrite in this pass also removes
            ' blank lines.
            While Not cAFile.EOF
                SearchTaskType = CryptString(cAFile.ReadLine(), False)
                If SearchTaskType <> "" Then
                    If SearchTaskBuffer Is Nothing Then
                        ReDim SearchTaskBuffer(0)
                    Else
                        ReDim Preserve SearchTaskBuffer(UBound(SearchTaskBuffer) + 1)
                    End If
                    SearchTaskBuffer(iCrtLine) = SearchTaskType
                    iCrtLine = iCrtLine + 1
                End If
            End While
            cAFile.Close()
            If iCrtLine <> iFileSize Then
                iCheckFile = FreeFile()
                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                cAFile.PrintLine(CryptString(Trim(Str(iCrtLine)), True))
                If Not SearchTaskBuffer Is Nothing Then
                    For iCrt2 = 0 To UBound(SearchTaskBuffer)
                        cAFile.PrintLine(CryptString(SearchTaskBuffer(iCrt2), True))
                    Next
                End If
                cAFile.Close()
                CheckSchedulerFileForChange = True
            End If
            SearchTaskBuffer = Nothing
            iFileSize = -1
            iCheckFile = FreeFile()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    iCheckFile = FreeFile()
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            SearchTaskType = CryptString(cAFile.ReadLine(), False)

            iFileSize = CInt(Val(SearchTaskType))

            iCrtLine = 0

            ' Each kind in field 4 needs an exact field count: 13 for kind 1, 10 for kind 2, 12
            ' for kind 3, 11 for kinds 4 and 5, and 12 for kinds 6 and 7. Lines with fewer than 5
            ' fields are always dropped, and kinds outside 1 to 7 are kept at any length of 5 or
            ' more.
            While Not cAFile.EOF
                SearchTaskType = CryptString(cAFile.ReadLine(), False)
                If SearchTaskType <> "" Then
                    If SearchTaskBuffer Is Nothing Then
                        ReDim SearchTaskBuffer(0)
                    Else
                        ReDim Preserve SearchTaskBuffer(UBound(SearchTaskBuffer) + 1)
                    End If
                    SearchTaskBuffer(iCrtLine) = SearchTaskType
                    ' The split uses the literal "?", the same character as g_sTaskFileSep.
                    temparray = SearchTaskBuffer(iCrtLine).Split(CChar("?"))
                    bDropLine = False
                    If temparray.Length < 5 Then
                        bDropLine = True
                    Else
                        iScheduleType = Val(temparray(4))
                        If iScheduleType = SchedulerStates.INVOKED Then
                            If temparray.Length <> 13 Then
                                bDropLine = True
                            End If
                        ElseIf iScheduleType = SchedulerStates.COMPLETED Then
                            If temparray.Length <> 10 Then
                                bDropLine = True
                            End If


                        ElseIf iScheduleType = SchedulerStates.ABORTEDBYUSER Then
                            If temparray.Length <> 12 Then
                                bDropLine = True
                            End If
                        ElseIf iScheduleType = SchedulerStates.OTHEREXCEPTION Then
                            If temparray.Length <> 11 Then
                                bDropLine = True
                            End If
                        ElseIf iScheduleType = SchedulerStates.CONFLICTED Then
                            If temparray.Length <> 11 Then
                                bDropLine = True
                            End If

                        ElseIf iScheduleType = SchedulerStates.APPLICATIONCLOSED Then
                            If temparray.Length <> 12 Then
                                bDropLine = True
                            End If

                        ElseIf iScheduleType = SchedulerStates.LIMITOPERATION Then
                            If temparray.Length <> 12 Then
                                bDropLine = True
                            End If
                        End If

                    End If
                    If bDropLine Then

                        If aDroppedLines Is Nothing Then
                            ReDim aDroppedLines(0)
                        Else
                            ReDim Preserve aDroppedLines(UBound(aDroppedLines) + 1)
                        End If
                        ' Positions are counted over non-empty lines, the same indexing the buffer
                        ' uses for the rewrite below.
                        aDroppedLines(UBound(aDroppedLines)) = iCrtLine
                        CheckSchedulerFileForChange = True
                    End If

                    iCrtLine = iCrtLine + 1
                End If
            End While
            cAFile.Close()

            If Not aDroppedLines Is Nothing Then
                iCheckFile = FreeFile()

                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                ' The header drops by the number of removed records. It matches the written lines
                ' because the count pass above already made the header equal to the non-empty line
                ' count.
                cAFile.PrintLine(CryptString(Trim(Str(iFileSize - (UBound(aDroppedLines) + 1))), True))
                For iCrt2 = 0 To UBound(SearchTaskBuffer)
                    bDropLine = False
                    For iCrt3 = 0 To UBound(aDroppedLines)
                        If iCrt2 = aDroppedLines(iCrt3) Then
                            bDropLine = True
                            Exit For
                        End If
                    Next
                    If Not bDropLine Then
                        cAFile.PrintLine(CryptString(SearchTaskBuffer(iCrt2), True))
                    End If
                Next
                cAFile.Close()
            End If

            aDroppedLines = Nothing
            SearchTaskBuffer = Nothing
            temparray = Nothing
            aDroppedLines = Nothing
            SearchTaskBuffer = Nothing

            'Start: Task numbers and file count match
            iCheckFile = FreeFile()

            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    iCheckFile = FreeFile()
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            SearchTaskType = CryptString(cAFile.ReadLine(), False)
            'Input the amount of tasks
            iFileSize = CInt(Val(SearchTaskType))
            'Get the tasks

            For iCrt3 = 1 To iFileSize
                ' Reads exactly as many records as the header states.
                SearchTaskType = CryptString(cAFile.ReadLine(), False)
                If Not SearchTaskBuffer Is Nothing Then
                    ReDim Preserve SearchTaskBuffer(UBound(SearchTaskBuffer) + 1)
                Else
                    ReDim SearchTaskBuffer(0)
                End If

                SearchTaskBuffer(UBound(SearchTaskBuffer)) = SearchTaskType
            Next
            cAFile.Close()

            ' When records are present, this pass always rewrites the file, but the result turns
            ' True only when some record's number changed. Example: records numbered 1, 3 and 4
            ' become 1, 2 and 3.
            If iFileSize > 0 Then
                'Input the amount of tasks
                iCheckFile = FreeFile()

                bIsFileOpen = False
                While Not bIsFileOpen
                    Try
                        iCheckFile = FreeFile()
                        cAFile.Open(g_sTaskFileName, FileMode.Create)
                        bIsFileOpen = True
                    Catch ex As IOException
                        bIsFileOpen = False
                    End Try
                End While
                cAFile.PrintLine(CryptString(Trim(Str(iFileSize)), True))

                For iCrt2 = 0 To UBound(SearchTaskBuffer)
                    temparray = SearchTaskBuffer(iCrt2).Split(CChar("?"))
                    If Val(temparray(0)) <> iCrt2 + 1 Then
                        SearchTaskBuffer(iCrt2) = Trim(Str(iCrt2 + 1))
                        For iCrt3 = 1 To UBound(temparray)
                            SearchTaskBuffer(iCrt2) = SearchTaskBuffer(iCrt2) & g_sTaskFileSep & temparray(iCrt3)
                        Next
                        CheckSchedulerFileForChange = True
                    End If
                    cAFile.PrintLine(CryptString(SearchTaskBuffer(iCrt2), True))


                Next
                cAFile.Close()
            End If
            cAFile.Close()

        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "CheckSchedulerFileForChange"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try
    End Function

    ''' <summary>
    ''' Marks every task whose state field is 1 (INVOKED) as 6 (APPLICATIONCLOSED) and leaves all
    ''' other fields and records as they were. The index checked for each kind is that kind's last
    ''' field, which holds because the preceding CheckSchedulerFileForChange drops records of the
    ''' wrong length. Nothing is returned.
    ''' </summary>
    Public Function ModifyStateString()
        Dim iFileSize As Integer
        Dim iCrt2 As Integer
        Dim SearchTaskBuffer() As String
        Dim cAFile As New cAsyncFile
        Dim iCrt3 As Integer
        Dim temparray() As String
        Dim iScheduleType As Double
        Dim bIsFileOpen As Boolean

        Try

            CheckSchedulerFileForChange()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            iFileSize = CInt(Val(CryptString(cAFile.ReadLine(), False)))
            ' A header of 0 gives an empty array, so no records are written after the header.
            ReDim SearchTaskBuffer(iFileSize - 1)

            For iCrt2 = 1 To iFileSize
                SearchTaskBuffer(iCrt2 - 1) = CryptString(cAFile.ReadLine(), False)
            Next
            cAFile.Close()
            bIsFileOpen = False
            While Not bIsFileOpen
                Try

                    cAFile.Open(g_sTaskFileName, FileMode.Create)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While

            cAFile.PrintLine(CryptString(Trim(Str(iFileSize)), True))
            For iCrt2 = 1 To iFileSize
                temparray = SearchTaskBuffer(iCrt2 - 1).Split(CChar("?"))
                iScheduleType = Val(temparray(4))

                If iScheduleType = SchedulerStates.INVOKED Then
                    ' Rebuilds the record from every field but the last and then appends the new
                    ' state.
                    If temparray(12) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                ElseIf iScheduleType = SchedulerStates.COMPLETED Then
                    If temparray(9) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                ElseIf iScheduleType = SchedulerStates.ABORTEDBYUSER Then
                    If temparray(11) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                ElseIf iScheduleType = SchedulerStates.OTHEREXCEPTION Then
                    If temparray(10) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                ElseIf iScheduleType = SchedulerStates.CONFLICTED Then
                    If temparray(10) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If

                ElseIf iScheduleType = SchedulerStates.APPLICATIONCLOSED Then
                    If temparray(11) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""
                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                ElseIf iScheduleType = SchedulerStates.LIMITOPERATION Then
                    If temparray(11) = Trim(Str(SchedulerStates.INVOKED)) Then
                        SearchTaskBuffer(iCrt2 - 1) = ""

                        For iCrt3 = LBound(temparray) To UBound(temparray) - 1
                            SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & temparray(iCrt3) & g_sTaskFileSep
                        Next
                        SearchTaskBuffer(iCrt2 - 1) = SearchTaskBuffer(iCrt2 - 1) & Trim(Str(SchedulerStates.APPLICATIONCLOSED))
                    End If
                End If

                cAFile.PrintLine(CryptString(SearchTaskBuffer(iCrt2 - 1), True))
            Next
            cAFile.Close()

        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "ModifyStateString"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try
    End Function

    ''' <summary>
    ''' Returns the last field of record iTaskNumber, the state that UpdateTaskAfterInvoke appended,
    ''' or "" after a repair rewrite.
    ''' </summary>
    Public Function GetStateString(ByVal iTaskNumber As Short) As String

        Dim sFileContent As String
        Dim cAFile As New cAsyncFile

        Dim iCrt As Short
        Dim iCheckFile As Integer
        Dim iTryNumber As Integer
        Dim bIsFileOpen As Boolean

        Dim sTaskArray() As String

        Try

            If CheckSchedulerFileForChange() Then
                GetStateString = ""
                Exit Function
            End If
            bIsFileOpen = False
            While Not bIsFileOpen
                Try
                    cAFile.Open(g_sTaskFileName, FileMode.Open)
                    bIsFileOpen = True
                Catch ex As IOException
                    bIsFileOpen = False
                End Try
            End While
            sFileContent = CryptString(cAFile.ReadLine, False)

            For iCrt = 1 To iTaskNumber
                sFileContent = CryptString(cAFile.ReadLine, False)
            Next
            cAFile.Close()
            sTaskArray = Split(sFileContent, g_sTaskFileSep)

            GetStateString = sTaskArray(UBound(sTaskArray))

        Catch ex As Exception
            cAFile.Close()
            Dim errfrm As New frmSendError
            With errfrm
                .FormNameForBug = "modScheduler"
                .SubroutineNameForBug = "GetStateString"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            errfrm.ShowDialog()
            Exit Function

        End Try
    End Function

    ''' <summary>
    ''' Parses "MM/dd/yyyy?hh:mm:ss?AM" into a Date. Hour 12 with PM stays 12, and hour 12 or 00
    ''' with AM is midnight. A malformed string throws, and SortTasks catches that.
    ''' </summary>
    Private Function GetDateForSortFromString(ByVal sDateString As String) As Date
        Dim retDate As Date

        Dim sarr() As String
        Dim sarr1() As String
        Dim sarr2() As String
        Dim Iyyyy As Integer
        Dim iMM As Integer
        Dim iDD As Integer
        Dim iHH As Integer
        Dim iTT As Integer
        Dim iSS As Integer
        Dim sAMPM As String
        sarr = sDateString.Split(CChar("?"))
        sarr1 = sarr(0).Split(CChar("/"))
        sarr2 = sarr(1).Split(CChar(":"))

        ' Date parts go through CInt, which throws on non-numeric text; time parts go through Val,
        ' which reads the leading digits and gives 0 when there are none.
        Iyyyy = CInt(sarr1(2))
        iMM = CInt(sarr1(0))
        iDD = CInt(sarr1(1))
        sAMPM = sarr(2)

        If sAMPM = "AM" Then
            iHH = CInt(Val(sarr2(0))) Mod 12
            iTT = CInt(Val(sarr2(1)))
            iSS = CInt(Val(sarr2(2)))
        Else
            If CDbl(Val(sarr2(0))) + 12 = 24 Then
                iHH = 12
            Else
                iHH = CInt(CDbl(Val(sarr2(0))) + 12)
            End If
            iTT = CInt(Val(sarr2(1)))
            iSS = CInt(Val(sarr2(2)))
        End If
        retDate = New DateTime(Iyyyy, iMM, iDD, iHH, iTT, iSS)

        Return retDate
    End Function

    ''' <summary>
    ''' Builds a Date from a date string read month first and a 12-hour time. The separators ".",
    ''' "-" or the culture's own are turned into "/" first. An empty or Nothing time is taken as
    ''' noon, because both compare equal to Nothing in VB.
    ''' </summary>
    Private Function GetDate(ByVal sDateString As String, ByVal sTimeString As String) As Date
        Dim runday As Date
        Dim Iyyyy As Integer
        Dim iMM As Integer
        Dim iDD As Integer
        Dim iHH As Integer
        Dim iTT As Integer
        Dim iSS As Integer
        Dim sampm As String
        Dim sArr() As String
        Dim sArr2() As String


        ' Only writes to the debug listeners; the result does not depend on it.
        Debug.WriteLine(DateTimeFormatInfo.CurrentInfo.DateSeparator)

        If sTimeString = Nothing Then
            sTimeString = "12:00:00" & g_sTaskFileSep & "PM"
        End If
        If sDateString.IndexOf(".") <> -1 Then
            sDateString = sDateString.Replace(".", "/")
        ElseIf sDateString.IndexOf("-") <> -1 Then
            sDateString = sDateString.Replace("-", "/")
        Else
            If sDateString.IndexOf("/") = -1 Then
                sDateString = sDateString.Replace(DateTimeFormatInfo.CurrentInfo.DateSeparator.ToString, "/")
            End If
        End If
        sArr = sDateString.Split(CChar("/"))
        iMM = CInt(Val(sArr(0)))
        iDD = CInt(Val(sArr(1)))
        Iyyyy = CInt(Val(sArr(2)))
        ' Val reads digits up to the first other character. "02:30:15?PM" therefore splits into
        ' "02", "30" and "15?PM", which give 2, 30 and 15 before the PM adjustment raises the hour
        ' to 14.
        sArr2 = sTimeString.Split(CChar(":"))
        ' PM adds 12 unless the text starts with "12", and AM maps a leading "12" to 0. The suffix
        ' may follow a separator or not, because only the ending is tested.
        If sTimeString.EndsWith("PM") Then
            If sTimeString.StartsWith("12") = False Then
                iHH = CInt(Val(sArr2(0)) + 12)
            Else
                iHH = CInt(Val(sArr2(0)))
            End If
            iTT = CInt(Val(sArr2(1)))
            iSS = CInt(Val(sArr2(2)))
        Else
            If sTimeString.StartsWith("12") Then
                iHH = 0
            Else
                iHH = CInt(Val(sArr2(0)))
            End If
            iTT = CInt(Val(sArr2(1)))
            iSS = CInt(Val(sArr2(2)))
        End If
        ' A part out of range, such as month 13, makes the DateTime constructor throw to the
        ' caller.
        runday = New DateTime(Iyyyy, iMM, iDD, iHH, iTT, iSS)

        Return runday
    End Function

    ''' <summary>
    ''' Formats a Date as "MM/dd/yyyy?hh:mm:ss?AM", which makes three fields once split on the
    ''' separator; every next-launch field and sFirstTask use this form. Example: a time of 14:05:09
    ''' gives "02:05:09?PM" after the date.
    ''' </summary>
    Private Function GetNewTimeStringsFromDate(ByVal dtDate As Date) As String
        Dim sNewTaskString As String = Nothing
        Dim sAMPM As String = Nothing
        Dim iHh12 As Integer = 0
        ' Hour 12 stays 12 with PM, and hour 0 stays 00 with AM, so midnight is written
        ' "00:...?AM"; GetDate, SortTasks and SetTimerInterval all read that back as hour 0.
        If dtDate.Hour > 11 Then
            sAMPM = "PM"
            If dtDate.Hour > 12 Then
                iHh12 = dtDate.Hour - 12
            Else
                iHh12 = dtDate.Hour
            End If
        Else
            sAMPM = "AM"
            iHh12 = dtDate.Hour
        End If
        ' Zero padding keeps every part at a fixed width, which SetTimerInterval's position-based
        ' parsing relies on.
        Dim sArr() As String = New String() {Format(dtDate.Month, "00"), "/", Format(dtDate.Day, "00"), "/", Format(dtDate.Year, "0000"), g_sTaskFileSep, Format(iHh12, "00"), ":", Format(dtDate.Minute, "00"), ":", Format(dtDate.Second, "00"), g_sTaskFileSep, sAMPM}
        sNewTaskString = Join(sArr, "")
        Return sNewTaskString
    End Function
End Module
End Namespace
