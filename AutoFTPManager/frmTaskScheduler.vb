' Builds or edits one scheduled-task record in the task file and shows the settings of an existing
' record. OnLoad fills the profile list and either sets defaults or, for a modify caption, calls
' InitialiseControls to load record m_iTaskNumber into the controls. The selection handlers keep
' the start label, the schedule frames and the custom interval in step. On OK, the enabled tasks
' are loaded and IsTaskConflicting computes this task's next launch with GetFollowedUpLaunch. A
' past one-time schedule asks for confirmation. AddTask or ModifyTask then turns GatherInput's
' "?"-joined record into a full rewrite of the file. Callers must set m_bIsModify and
' m_iTaskNumber before the form loads.
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect
Namespace AutoFTPManager
Friend Class frmTaskScheduler
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' "" is the normal mode. "1" fixes the profile combo to szProfileName and disables the profile
    ''' and operation choices; OnLoad reads this flag.
    ''' </summary>
    Dim m_DisplayFlag As String
    Dim szProfileName As String
    Friend taskcount As Long
    Dim iTextIndex As Short
    Dim iSeconds As Short
    Dim iSecs As Short
    ''' <summary>
    ''' Zero-based day selection that cmbYearlyMonth_SelectedIndexChanged reapplies after it
    ''' rebuilds the day list. OnLoad sets it to 0, and InitialiseControls sets it from a stored
    ''' record.
    ''' </summary>
    Dim iDayIndex As Short
    Dim iDailyPrevVal As Integer
    Dim iChangePrevVal As Integer
    ''' <summary>
    ''' Holds the scrollbar value taken when vsbFrequency is entered; txtCustom_KeyDown also sets it
    ''' before it simulates a scroll.
    ''' </summary>
    Dim iFreqPrevVal As Integer
    Const MSG_TASK_WARNING_FOR_ONCE_AT As String = "Auto FTP Manager will not be able to invoke this schedule as the date and time you have specified is older than the current date or time. Do you want to continue adding the schedule?"
    Public m_iTaskNumber As Integer
    Public m_bIsModify As Boolean
    ''' <summary>
    ''' These three indices match cmbOperation's item order. The operation code stored in a record
    ''' is the index plus 1, so transfer is 1, backup is 2 and cleanup is 3.
    ''' </summary>
    Public Const SYNCHINDEX As Integer = 0
    Public Const BACKUPINDEX As Integer = 1
    Public Const CLEANUPINDEX As Integer = 2

    ''' <summary>
    ''' Profile of the task on screen. IsTaskConflicting fills it before IsAnyConflictTaskPresent
    ''' compares it with the profiles of other tasks.
    ''' </summary>
    Private objProfCurrentTask As udtProfileRec
    ''' <summary>
    ''' Next launch of the task on screen, in the same "date time" form as m_sFollowedLaunch in the
    ''' task list, or "No Launch".
    ''' </summary>
    Private szFollowedupLaunch As String
    ''' <summary>
    ''' Enabled tasks, reloaded on each OK click before the conflict check runs.
    ''' </summary>
    Private objTaskList() As clsTaskInfo
    Private objProfiles() As clsProfileConflict

    ''' <summary>
    ''' Profile descriptions already found not to conflict during one check, so ProfileRead runs at
    ''' most once for each of them.
    ''' </summary>
    Private m_arrCheckedProfiles As ArrayList
    ''' <summary>
    ''' Created on first use; maps a host name to the text of its first resolved address.
    ''' </summary>
    Private m_hsIPAddresses As Hashtable

    ''' <summary>
    ''' Normal mode: the profile and operation stay selectable.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        m_DisplayFlag = ""
    End Sub
    ''' <summary>
    ''' displayflg "1" locks the form to the profile description szProfileNm once OnLoad runs.
    ''' </summary>
    Public Sub New(ByVal displayflg As String, ByVal szProfileNm As String)
        MyBase.New()
        InitializeComponent()

        m_DisplayFlag = displayflg
        szProfileName = szProfileNm
    End Sub

    ''' <summary>
    ''' Returns DtpTime as "hh:mm:ss?AM" or "hh:mm:ss?PM". The "?" becomes a field separator, so the
    ''' time fills two record fields. Example: 14:05:37 gives hour 14, which is 12 or more, so 14 -
    ''' 12 = 2 is padded to "02" with PM; the minute is "05", and the result is "02:05:00?PM". Hour
    ''' 12 gives "00" with PM, and hour 0 gives "00" with AM. On an exception the error dialog is
    ''' shown and the function returns Nothing.
    ''' </summary>
    Private Function GetTime() As String
        Try
            Dim space, My_Time, AM_PM, timestr_FTP, hour, minute, second As String
            Dim curposition As Integer
            My_Time = DtpTime.Text
            ' The AM/PM taken here from the picker's text is replaced below by a value computed
            ' from the hour.
            curposition = My_Time.LastIndexOf(" ")
            AM_PM = My_Time.Substring(curposition)
            AM_PM = AM_PM.Trim()


            ' hour is a String. The comparison and the subtraction use implicit numeric
            ' conversion, and the Length test then pads one digit to two.
            hour = DtpTime.Value.Hour
            If hour >= 12 Then
                hour = hour - 12
                AM_PM = "PM"
            Else
                AM_PM = "AM"
            End If
            If hour.Length = 1 Then
                hour = "0" & hour
            End If

            minute = DtpTime.Value.Minute
            If minute.Length = 1 Then
                minute = "0" & minute
            End If
            second = DtpTime.Value.Second
            If second.Length = 1 Then
                second = "0" & second
            End If
            ' Seconds are written as "00" whatever the picker holds.
            second = "00"


            timestr_FTP = hour & ":" & minute & ":" & second & "?" & AM_PM
            Return timestr_FTP

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "GetTime"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Used for Daily schedules. It builds the same "hh:mm:ss?AM/PM" text as GetTime, with the
    ''' 12-hour hour and the seconds fixed to "00".
    ''' </summary>
    Private Function GetDailyTime() As String
        Try
            Dim space As String
            Dim My_Time As String
            Dim AM_PM As String
            Dim timestr_FTP As String
            Dim hour As String
            Dim minute As String
            Dim second As String
            Dim curposition As Integer
            My_Time = DtpTime.Text
            curposition = My_Time.LastIndexOf(" ")
            AM_PM = My_Time.Substring(curposition)
            AM_PM = AM_PM.Trim()
            hour = DtpTime.Value.Hour
            If hour >= 12 Then
                hour = hour - 12
                AM_PM = "PM"
            Else
                AM_PM = "AM"
            End If
            If hour.Length = 1 Then
                hour = "0" & hour
            End If
            minute = DtpTime.Value.Minute
            If minute.Length = 1 Then
                minute = "0" & minute
            End If
            second = DtpTime.Value.Second
            If second.Length = 1 Then
                second = "0" & second
            End If
            second = "00"
            ' Example: 09:30 gives hour 9, which is below 12, so the result is "09:30:00?AM".
            timestr_FTP = hour & ":" & minute & ":" & second & "?" & AM_PM
            Return timestr_FTP

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "GetDailyTime"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Builds a task record without its leading task number: name ? operation code ? enabled ?
    ''' schedule type ? type-specific fields ? previous launch ? CalcLaunches output. With
    ''' iTaskNumber above 0, a state field is appended; AddTask appends that field itself. On an
    ''' exception it shows the error dialog and returns Nothing, which both callers test before they
    ''' write.
    ''' </summary>
    Private Function GatherInput(Optional ByVal iTaskNumber As Short = 0) As String
        Try
            Dim iLoop As Short
            Dim ProfileName As String
            Dim ProfileDesc As String
            Dim ProfNameArray(1) As String
            Dim Operation As String
            Dim Var_DayofMonth As String
            Dim Var_hours As String
            Dim Var_HourNum As Short
            Dim hour As String
            Dim minutes As String
            Dim MinNum As Short
            Dim SecNum As Short
            Dim second As String
            Dim Days As String
            Dim DayNum As Short
            Dim VarDayofweek As String
            Dim FinalString As String
            Dim strMinute As String
            Dim strSecond As String
            Dim PrevLaunch As String
            Dim strProfile As String
            Dim szbackuplabel As String
            Dim szBackupProfileName As String
            Dim enabled As String
            Dim Var_enabled As String


            ' A new task has no previous launch and stores "NA". An edited task keeps the value
            ' GetPrevLaunch reads for its number.
            If m_bIsModify = False Then
                PrevLaunch = "NA"
            Else
                PrevLaunch = GetPrevLaunch(iTaskNumber)
            End If


            ' For backup, the "?" parts of the label are rejoined with "#" so the name cannot
            ' split the record's "?" fields. Example: "A?B" gives "A#B". A label without "?" skips
            ' the loop and is kept whole, because the Nothing start value concatenates as empty
            ' text.
            If Me.cmbOperation.SelectedIndex <> 1 Then
                szBackupProfileName = Trim(Me.cmbProfiles.Text)
                'checks for selection of backup operation.if yes then selects the profile name stored under backup label
            Else
                Dim szProfs() As String
                Dim szTemp As String
                Dim x As Short
                szTemp = Trim(Me.cmbBackupLabels.Text)
                szProfs = Split(szTemp, "?")
                For x = LBound(szProfs) To UBound(szProfs) - 1
                    szBackupProfileName = szBackupProfileName & szProfs(x) & "#" 'instead of ? "#" for the merge profiles
                Next
                szBackupProfileName = szBackupProfileName & szProfs(UBound(szProfs))
            End If

            ' Stored operation code is the combo index plus 1; index 0 gives "1".
            Select Case Me.cmbOperation.SelectedIndex
                Case 0 'automated transfer
                    Operation = "1"
                Case 1 'backup
                    Operation = "2"
                Case 2 'cleanup
                    Operation = "3"
            End Select

            ' An Indeterminate check box matches neither case and leaves the enabled field empty.
            Select Case Me.chkEnabled.CheckState
                Case System.Windows.Forms.CheckState.Checked
                    Var_enabled = "1"
                Case System.Windows.Forms.CheckState.Unchecked
                    Var_enabled = "0"
            End Select
            'disabling the invocation of unregistered profiles

            If RegDoReg(0, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then
                ' When RegDoReg reports the product is not registered, the task is saved disabled
                ' unless it uses the profile shown at trvProfiles.Nodes(1).Nodes(0). For a backup,
                ' the backup's profile name from GetBackUpRecord is compared with the name for
                ' that node's description.
                If Me.cmbOperation.SelectedIndex <> 1 Then
                    If String.Compare(szBackupProfileName.ToLower.Trim, g_oFrmMain.trvProfiles.Nodes(1).Nodes(0).Text.ToLower.Trim) <> 0 Then
                        Var_enabled = "0"
                    End If
                Else
                    Dim szProfName As String
                    szProfName = GetBackUpRecord(szBackupProfileName)
                    If String.Compare(szProfName, GetProfileNameForDesc(g_oFrmMain.trvProfiles.Nodes(1).Nodes(0).Text)) <> 0 Then
                        Var_enabled = "0"
                    End If
                End If
            End If
            ' The schedule-type code follows cmbWhen's text: Once 1, Hourly 2, Daily 3, Weekly 4,
            ' Monthly 5, Yearly 6, Custom 7. Text matching none of these leaves FinalString
            ' Nothing. InitialiseControls reads the fields back by these positions, so a change to
            ' any branch's layout must be made there too.
            Select Case Me.cmbWhen.Text
                Case "Once at"
                    Days = "1"

                    ProfileDesc = Format(dtpOnce.Value.Date, "dd/MM/yyyy")

                    ' The date is rebuilt from zero-padded parts, so day 3 of month 1 gives
                    ' "03/01/" followed by the year. This dd/MM/yyyy text goes to CalcLaunches;
                    ' the stored field goes through CvrtToMnthPrfxDate first.
                    Dim szDay As String = dtpOnce.Value.Date.Day
                    If szDay.Length = 1 Then
                        szDay = "0" & szDay
                    End If
                    Dim szMonth As String = dtpOnce.Value.Date.Month
                    If szMonth.Length = 1 Then
                        szMonth = "0" & szMonth
                    End If
                    Dim szYear As String = dtpOnce.Value.Date.Year
                    ProfileDesc = szDay & "/" & szMonth & "/" & szYear
                    Var_hours = GetTime()
                    ' In a Once record the fields are: 5 the date, 6 the time, 7 AM/PM, 8
                    ' PrevLaunch, then the launch fields. Field 0 is the task number that AddTask
                    ' or ModifyTask adds.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & CvrtToMnthPrfxDate(ProfileDesc) & "?" & Var_hours & "?" & PrevLaunch & "?" & CalcLaunches(1, ProfileDesc, Var_hours)
                Case "Hourly"
                    Days = "2"
                    Var_hours = GetTime()
                    ' Hourly keeps no time of its own. InitialiseControls takes the hour back from
                    ' the launch fields after PrevLaunch, at positions 7 and 8.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & PrevLaunch & "?" & CalcLaunches(2, Format(Today, "dd/MM/yyyy"), Var_hours)
                Case "Daily"
                    Days = "3"
                    Var_hours = GetDailyTime()
                    ' In a Daily record fields 5 and 6 hold the time and its AM/PM.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & Var_hours & "?" & PrevLaunch & "?" & CalcLaunches(3, Format(Today, "dd/MM/yyyy"), Var_hours)

                Case "Weekly"
                    Days = "4"
                    ' Sunday to Saturday are stored as 1 to 7, and the same mapping is read back
                    ' in InitialiseControls. If no option is checked, the field stays empty.
                    If Me.OptSun.Checked = True Then
                        VarDayofweek = 1
                    ElseIf Me.OptMon.Checked = True Then
                        VarDayofweek = 2
                    ElseIf Me.OptTue.Checked = True Then
                        VarDayofweek = 3
                    ElseIf Me.OptWed.Checked = True Then
                        VarDayofweek = 4
                    ElseIf Me.OptThu.Checked = True Then
                        VarDayofweek = 5
                    ElseIf Me.OptFri.Checked = True Then
                        VarDayofweek = 6
                    ElseIf Me.OptSat.Checked = True Then
                        VarDayofweek = 7
                    End If
                    Dim szExtractedTime As String

                    szExtractedTime = GetTime()
                    ' Weekly takes its base date from GetNow(), while the other repeating types
                    ' use Today.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & VarDayofweek & "?" & PrevLaunch & "?" & CalcLaunches(4, Format(GetNow(), "dd/MM/yyyy"), szExtractedTime, VarDayofweek)
                Case "Monthly"
                    Days = "5"
                    ' cmbMonthly's items are already "01" to "28", so the padding only affects
                    ' typed one-character text.
                    If Me.cmbMonthly.Text.Length = 1 Then
                        Var_DayofMonth = "0" & Me.cmbMonthly.Text
                    Else
                        Var_DayofMonth = cmbMonthly.Text
                    End If
                    Var_hours = GetTime()
                    ' The launch base is the chosen day in the current month and year.
                    ' Format(year, "00") still yields all four digits of the year.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & Var_DayofMonth & "?" & PrevLaunch & "?" & CalcLaunches(5, Format(Val(Me.cmbMonthly.Text), "00") & "/" & Format(Month(Today), "00") & "/" & Format(Year(Today), "00"), Var_hours)
                Case "Yearly"
                    Days = "6"
                    Var_hours = GetTime()
                    ' Month and day are stored as the combo indices plus 1, zero-padded. Month
                    ' index 1 with day index 13 stores "02" and "14" and passes "14/02/" plus the
                    ' year to CalcLaunches.
                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & Format(Me.cmbYearlyMonth.SelectedIndex + 1, "00") & "?" & Format((Me.cmbYearlyDay.SelectedIndex + 1), "00") & "?" & PrevLaunch & "?" & CalcLaunches(6, Format(Me.cmbYearlyDay.SelectedIndex + 1, "00") & "/" & Format(Me.cmbYearlyMonth.SelectedIndex + 1, "00") & "/" & Format(Year(Today), "0000"), Var_hours)
                Case "Custom"
                    Days = "7"
                    ' Custom stores the unit as cmbCustom's index plus 1 and the interval padded
                    ' to two digits. Index 0 with text "5" stores "1" and "05".
                    ProfileDesc = Format(Val(CStr(Me.cmbCustom.SelectedIndex)) + 1, "0")
                    Var_hours = Format(Val(txtCustom.Text), "00")
                    Dim szLaunchTime As String
                    Dim colonIndex As Integer
                    ' CalcLaunches gets only the "hh:mm:ss" part before the "?". For PM times it
                    ' gets unpadded 24-hour text instead, so 14:05 becomes "14:5:00". An AM time
                    ' of 9:05 stays "09:05:00".
                    szLaunchTime = GetTime()
                    colonIndex = szLaunchTime.IndexOf("?")
                    szLaunchTime = szLaunchTime.Substring(0, colonIndex)

                    Dim szTime As String
                    szTime = DtpTime.Text.Trim
                    If DtpTime.Value.Hour >= 12 Then
                        szTime = szTime & ": PM"
                    Else
                        szTime = szTime & ": AM"
                    End If
                    ' The PM test is met whenever the picker's hour is 12 or more, because of the
                    ' suffix added just above.
                    If szTime.IndexOf("PM") <> -1 Then
                        szLaunchTime = DtpTime.Value.TimeOfDay.Hours & ":" & DtpTime.Value.TimeOfDay.Minutes & ":00"
                    End If

                    FinalString = szBackupProfileName & "?" & Operation & "?" & Var_enabled & "?" & Days & "?" & ProfileDesc & "?" & Var_hours & "?" & PrevLaunch & "?" & CalcLaunches(7, Format(Today, "dd/MM/yyyy"), szLaunchTime, Me.cmbCustom.SelectedIndex + 1, CShort(Val(txtCustom.Text)))
            End Select
            ' Either branch appends NOTINVOKED, so an edited task is stored as not yet invoked.
            If iTaskNumber > 0 Then
                If GetStateString(iTaskNumber) = Trim(Str(SchedulerStates.NOTINVOKED)) Then
                    Return FinalString & "?" & Trim(Str(SchedulerStates.NOTINVOKED))
                Else
                    Return FinalString & "?" & Trim(Str(SchedulerStates.NOTINVOKED))
                End If
            Else
                Return FinalString
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "GatherInput"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Replaces record m_iTaskNumber in the task file. It reads the count line and every record
    ''' into FinalString, reopens the file with Create, and writes the count, the earlier records,
    ''' "number?" plus the new input, and the later records. The task keeps its number, so records
    ''' stay numbered 1 to total in file order.
    ''' </summary>
    Private Sub ModifyTask()
        Dim objfile As New cAsyncFile
        Try
            Dim FinalString() As String
            Dim iLoop As Short
            Dim iStart As Short
            Dim szFinalString As String
            Dim iFnumLocal As Integer
            Dim bOpened As Boolean
            Dim total As Short
            Dim szbuf As String

            szFinalString = GatherInput(m_iTaskNumber)
            ' GatherInput returns Nothing after it has already reported an error; the file is then
            ' left untouched.
            If szFinalString Is Nothing Then Exit Sub
            iFnumLocal = FreeFile()


            bOpened = False
            ' Open is retried until it succeeds; an IOException means the file is busy and the
            ' loop tries again at once.
            Do While Not bOpened
                Try
                    iFnumLocal = FreeFile()
                    objfile.Open(g_sTaskFileName, System.IO.FileMode.Open)
                    bOpened = True
                Catch ex As System.IO.IOException
                    bOpened = False
                End Try
            Loop
            ' The first line holds the record count. Each line goes through CryptString with False
            ' when read and with True when written.
            szbuf = CryptString(objfile.ReadLine(), False)

            total = Val(szbuf)
            If total > 0 Then

                ' Records are kept at 1-based positions, so line n of the records lands in
                ' FinalString(n) and index 0 is unused.
                ReDim FinalString(total + 1)
                iStart = 1

                Do Until objfile.EOF
                    szbuf = CryptString(objfile.ReadLine(), False)

                    FinalString(iStart) = szbuf
                    iStart = iStart + 1
                Loop
            End If
            objfile.Close()

            iFnumLocal = FreeFile()
            bOpened = False
            Do While Not bOpened
                Try
                    iFnumLocal = FreeFile()
                    ' FileMode.Create truncates the file, so the full set of lines gathered above
                    ' must be written back in the same order.
                    objfile.Open(g_sTaskFileName, IO.FileMode.Create)
                    bOpened = True
                Catch ex As System.IO.IOException
                    bOpened = False
                End Try
            Loop
            ' The count is unchanged because one record is replaced and none are added.
            objfile.PrintLine(CryptString(Trim(Str(total)), True))

            For iLoop = 1 To m_iTaskNumber - 1
                objfile.PrintLine(CryptString(FinalString(iLoop), True))
            Next iLoop

            ' The edited record gets its old number back in front, matching the "number?fields"
            ' form of the other lines.
            objfile.PrintLine(CryptString(Trim(Str(m_iTaskNumber)) & "?" & szFinalString, True))


            For iLoop = m_iTaskNumber + 1 To total
                objfile.PrintLine(CryptString(FinalString(iLoop), True))
            Next iLoop

            objfile.Close()
            If RegDoReg(0, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then

                ' Unregistered copies pass the new record's fields to ShowLimitation.
                ShowLimitation(szFinalString.Split(CType("?", Char())), 1)
            End If
        Catch ex As Exception
            ' The file is closed before the error dialog, so the retry loops in other routines can
            ' open it again.
            objfile.Close()
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "ModifyTask"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Appends a new task. It gathers input, adds the NOTINVOKED state, reads the whole file, then
    ''' rewrites it with the count raised by one and the new record numbered total + 1 at the end.
    ''' Example: a file with 3 tasks gets header "4" and a last line "4?...".
    ''' </summary>
    Private Sub AddTask()
        Dim objfile As New cAsyncFile
        Try
            Dim FinalString() As String
            Dim iLoop As Short
            Dim iStart As Short
            Dim szFinalString As String
            Dim iFnumLocal As Integer
            Dim bOpened As Boolean
            Dim total As Short
            Dim szbuf As String

            szFinalString = GatherInput(0)
            If szFinalString Is Nothing Then Exit Sub
            szFinalString = szFinalString & "?" & Trim(Str(SchedulerStates.NOTINVOKED))
            ' CheckSchedulerFileForChange runs before the file is read, so the count and records
            ' used here are current.
            CheckSchedulerFileForChange()

            iFnumLocal = FreeFile()
            bOpened = False

            Do While Not bOpened
                Try
                    iFnumLocal = FreeFile()
                    objfile.Open(g_sTaskFileName, IO.FileMode.Open)
                    bOpened = True
                Catch ex As System.IO.IOException
                    bOpened = False
                End Try
            Loop

            szbuf = CryptString(objfile.ReadLine(), False)

            total = Val(szbuf)
            If total > 0 Then  'if the file contains previously stored records then reading of that data and splitting of the data in to an array
                ReDim FinalString(total + 2)
                iStart = 1
                Do Until objfile.EOF
                    szbuf = CryptString(objfile.ReadLine(), False)
                    FinalString(iStart) = szbuf
                    iStart = iStart + 1
                Loop
            End If
            objfile.Close()

            iFnumLocal = FreeFile()
            bOpened = False
            Do While Not bOpened
                Try
                    iFnumLocal = FreeFile()
                    objfile.Open(g_sTaskFileName, IO.FileMode.Create)
                    bOpened = True
                Catch ex As System.IO.IOException
                    bOpened = False
                End Try
            Loop
            ' The header must equal the new record's number, because InitialiseControls finds task
            ' n by reading n + 1 lines.
            objfile.PrintLine(CryptString(Trim(Str(total + 1)), True))

            For iLoop = 1 To total
                objfile.PrintLine(CryptString(FinalString(iLoop), True))
            Next iLoop

            objfile.PrintLine(CryptString(Trim(Str(total + 1)) & "?" & szFinalString, True))
            objfile.Close()

            If RegDoReg(0, RegCmd.RC_CHECKONLY) <> RegStatus.DR_REGISTERED Then

                ShowLimitation(szFinalString.Split(CType("?", Char())), 1)
            End If
        Catch ex As Exception
            ' On any failure the file is closed, but the record may not have been written.
            objfile.Close()
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "addTask"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Also called from IsAnyConflictTaskPresent when the user declines in the conflict dialog,
    ''' which ends the form with Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    Private Sub InitialiseControls()
        Try
            Dim recvdbuf As String
            Dim temparray() As String
            Dim timeparts() As String
            ' At least 12 slots exist, so fixed indices up to 11 are valid even for short records;
            ' longer records grow the array below.
            Dim rowvalues(11) As String
            Dim fnumlocal, i As Integer
            Dim varSpace As Short
            Dim msgstr As String
            Dim objfile As New cAsyncFile

            Me.cmbProfiles.SelectedIndex = 0
            fnumlocal = FreeFile()
            Dim bOpened As Boolean
            bOpened = False
            Do While Not bOpened
                Try
                    fnumlocal = FreeFile()
                    objfile.Open(g_sTaskFileName, IO.FileMode.Open)
                    bOpened = True
                Catch ex As System.IO.IOException
                    bOpened = False
                End Try
            Loop

            For i = 1 To m_iTaskNumber + 1
                recvdbuf = CryptString(objfile.ReadLine(), False)
            Next i
            objfile.Close()

            temparray = Split(recvdbuf, "?")
            If (UBound(temparray) >= rowvalues.Length) Then
                ReDim rowvalues(UBound(temparray))
            End If
            For i = LBound(temparray) To UBound(temparray)
                rowvalues(i) = temparray(i)
            Next i
            ' The stored operation code is 1-based and the combo index is 0-based. Setting the
            ' index raises cmbOperation_SelectedIndexChanged, which shows the profile combo or the
            ' backup combo.
            Me.cmbOperation.SelectedIndex = Val(rowvalues(2)) - 1
            ' Stored "0" or "1" maps directly onto Unchecked or Checked.
            Me.chkEnabled.CheckState = CInt(Val(rowvalues(3)))

            For i = 0 To cmbProfiles.Items.Count - 1

                If rowvalues(1) = cmbProfiles.Items.Item(i) Then
                    cmbProfiles.SelectedIndex = i
                End If
            Next i
            'gets the selected profile name stored in the backup label.

            For i = 0 To cmbBackupLabels.Items.Count - 1
                ' Field 1 is matched against the backup labels too; only the combo that matches
                ' the operation is visible.
                If rowvalues(1) = cmbBackupLabels.Items.Item(i) Then
                    cmbBackupLabels.SelectedIndex = i
                End If
            Next i
            Select Case Val(rowvalues(4))

                Case 1

                    fronce.Visible = True
                    temparray = Split(rowvalues(5), "/")
                    ' The Once date field is split on "/" and read as month, day, year, with index
                    ' 0 as the month and index 1 as the day.
                    dtpOnce.Value = New Date(CInt(rowvalues(5).Split(CType("/", Char()))(2)), CInt(rowvalues(5).Split(CType("/", Char()))(0)), CInt(rowvalues(5).Split(CType("/", Char()))(1)))
                    iDayIndex = Val(temparray(1)) - 1

                    temparray = Split(rowvalues(6), ":")
                    ' The string is parsed into the picker's Value as a Windows picker parses its
                    ' Text (Mono's picker takes Text only in its own "HH : mm" format), so the
                    ' 12-hour hour has to be followed by its AM/PM field.
                    DtpTime.Value = Date.Parse(temparray(0) & " : " & temparray(1) & " " & rowvalues(7))
                Case 2 'Hourly

                    ' Hourly records have no time field of their own; the time and AM/PM come from
                    ' fields 7 and 8.
                    timeparts = Split(rowvalues(7), ":")
                    DtpTime.Value = Date.Parse(timeparts(0) & " : " & timeparts(1) & " " & rowvalues(8))
                Case 3 'Daily

                    ' Daily keeps its time right after the schedule type, in fields 5 and 6.
                    temparray = Split(rowvalues(5), ":")
                    DtpTime.Value = Date.Parse(temparray(0) & " : " & temparray(1) & " " & rowvalues(6))

                Case 4 'weekly

                    ' For Weekly, field 5 is the weekday and field 6 is PrevLaunch, so the time
                    ' comes from fields 8 and 9.
                    timeparts = Split(rowvalues(8), ":")
                    DtpTime.Value = Date.Parse(timeparts(0) & " : " & timeparts(1) & " " & rowvalues(9))
                    If CDbl(rowvalues(5)) = 1 Then
                        Me.OptSun.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 2 Then
                        Me.OptMon.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 3 Then
                        Me.OptTue.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 4 Then
                        Me.OptWed.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 5 Then
                        Me.OptThu.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 6 Then
                        Me.OptFri.Checked = True

                    ElseIf CDbl(rowvalues(5)) = 7 Then
                        Me.OptSat.Checked = True

                    End If
                Case 5 'Monthly
                    timeparts = Split(rowvalues(8), ":")
                    DtpTime.Value = Date.Parse(timeparts(0) & " : " & timeparts(1) & " " & rowvalues(9))

                    frMonthly.Visible = True
                    Dim iDate As Short
                    iDate = 1
                    ' The day list is filled here first, so the stored day can be selected before
                    ' cmbWhen's handler runs.
                    Do While iDate <= 28
                        Me.cmbMonthly.Items.Add(Format(iDate, "00"))
                        iDate = iDate + 1
                    Loop
                    cmbMonthly.SelectedIndex = Val(rowvalues(5)) - 1
                    ' temparray still holds the whole record at this point, so temparray(5) is the
                    ' stored day.
                    iDayIndex = CShort(temparray(5)) - 1

                Case 6 'yearly
                    frYearly.Visible = True
                    ' temparray is the whole record here too, with the month in field 5 and the
                    ' day in field 6. Setting the month first raises
                    ' cmbYearlyMonth_SelectedIndexChanged, which rebuilds the day list. The stored
                    ' day is selected only after that.
                    Me.cmbYearlyMonth.SelectedIndex = Val(temparray(5)) - 1
                    Me.cmbYearlyDay.SelectedIndex = CDbl(temparray(6)) - 1
                    timeparts = Split(rowvalues(9), ":")
                    DtpTime.Value = Date.Parse(timeparts(0) & " : " & timeparts(1) & " " & rowvalues(10))

                Case 7
                    frCustom.Visible = True
                    ' Custom keeps the unit in field 5 and the interval in field 6; PrevLaunch is
                    ' field 7, so the time sits in fields 9 and 10.
                    Me.cmbCustom.SelectedIndex = Val(rowvalues(5)) - 1
                    txtCustom.Text = rowvalues(6)
                    timeparts = Split(rowvalues(9), ":")
                    DtpTime.Value = Date.Parse(timeparts(0) & " : " & timeparts(1) & " " & rowvalues(10))
            End Select
            ' cmbWhen is set last. Its handler shows the frames and, in modify mode, keeps the
            ' monthly and yearly choices made above.
            Me.cmbWhen.SelectedIndex = Val(rowvalues(4)) - 1
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "InitialiseControls"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Sets the help page and a default time five minutes ahead, and loads the profile descriptions
    ''' that are not quick-connect profiles, starting at index 1. It then applies defaults for a new
    ''' task, and either loads an existing record or locks the form to one profile, depending on
    ''' m_DisplayFlag and the caption.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            Dim iLoop As Short

            SetHelpString(Me, "ViewingScheduledTasks.htm")
            Dim strTime As String
            ' strTime holds only the current time with a 12-hour hour; it is used below just for
            ' the seconds.
            If TimeOfDay.Hour > 11 Then
                If TimeOfDay.Hour = 12 Then
                    strTime = TimeOfDay.Hour & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " PM"
                Else
                    strTime = TimeOfDay.Hour - 12 & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " PM"
                End If
            Else
                strTime = TimeOfDay.Hour & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " AM"
            End If
            Me.DtpTime.Value = Now.AddMinutes(5)
            iDayIndex = 0

            Dim szProfileDescriptions() As String
            szProfileDescriptions = GetProfileDescList()
            ' Index 0 of GetProfileDescList's result is skipped; items come from index 1 upward.
            For iLoop = 1 To UBound(szProfileDescriptions)
                If isQuickConnectProfile(szProfileDescriptions(iLoop)) = False Then
                    Me.cmbProfiles.Items.Add(szProfileDescriptions(iLoop))
                End If
            Next iLoop


            If m_bIsModify = False Then

                Dim temparray() As String
                ' Example: "2:7:9 PM" splits on ":" into a third part "9 PM", which splits on
                ' space into "9", so iSeconds and iSecs become 9.
                temparray = Split(strTime, ":")
                temparray = Split(temparray(2), " ")
                iSeconds = CShort(Val(Format(Val(temparray(0)), "00")))
                iSecs = CShort(Val(Format(Val(temparray(0)), "00")))
                Me.cmbOperation.SelectedIndex = 0
                ' Index 2 of cmbWhen is the default schedule. Setting it raises
                ' cmbWhen_SelectedIndexChanged, which shows the matching frame.
                Me.cmbWhen.SelectedIndex = 2

                Me.cmbCustom.SelectedIndex = 0
                Me.chkEnabled.CheckState = CheckState.Checked
                Me.cmbProfiles.SelectedIndex = 0
            End If
            If m_DisplayFlag = "" Then
                ' Modify mode is taken from the caption, so the caption text must match this
                ' string exactly.
                If (Me.Text = "Modify Scheduled Task") Then
                    InitialiseControls()
                End If
                objProfiles = GetAutomationProfileList(g_sProfileFileName, "?")

            ElseIf m_DisplayFlag = "1" Then
                Me.cmbProfiles.Visible = True
                Me.cmbBackupLabels.Visible = False
                Me.cmbOperation.SelectedIndex = 0
                ' The list is cleared before it is refilled, so the items added above are not
                ' doubled.
                Me.cmbProfiles.Items.Clear()
                szProfileDescriptions = GetProfileDescList()
                For iLoop = 1 To UBound(szProfileDescriptions)
                    If isQuickConnectProfile(szProfileDescriptions(iLoop)) = False Then
                        Me.cmbProfiles.Items.Add(szProfileDescriptions(iLoop))
                    End If
                Next iLoop

                Dim loc_selectedProfile As Integer
                ' FindStringExact returns -1 when the description is absent, which leaves no
                ' profile selected.
                loc_selectedProfile = Me.cmbProfiles.FindStringExact(szProfileName)
                Me.cmbProfiles.SelectedIndex = loc_selectedProfile
                objProfiles = GetAutomationProfileList(g_sProfileFileName, "?")
                ' Both combos are disabled, so the locked profile and the transfer operation
                ' cannot be changed.
                Me.cmbProfiles.Enabled = False
                Me.cmbOperation.Enabled = False
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub


    Private Sub vsbFrequency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsbFrequency.Enter
        Try
            iFreqPrevVal = vsbFrequency.Value
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "vsbFrequency_Enter"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the enabled task list is loaded, then the conflict check runs and may stop
    ''' the save, then a one-time schedule in the past asks for confirmation, and only then is the
    ''' task added or modified. The form then closes with OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try

            Dim iResponse As Integer
            Dim InvokeDateTime As Date
            Dim tmpstr As String
            objTaskList = GetEnabledTaskList()
            If IsTaskConflicting() Then
                Exit Sub
            End If

            If Me.cmbWhen.Text = "Once at" Then
                ' The one-time moment combines dtpOnce's date with DtpTime's hour and minute and
                ' zero seconds.
                InvokeDateTime = New Date(dtpOnce.Value.Year, dtpOnce.Value.Month, dtpOnce.Value.Day, DtpTime.Value.Hour, DtpTime.Value.Minute, 0)
                tmpstr = DtpTime.Value
                ' A positive difference means that moment is already past. Yes goes on to save, No
                ' closes the form without saving, and Cancel stays on the form.
                If DateDiff(DateInterval.Second, InvokeDateTime, (Now)) > 0 Then
                    Dim dialresult As MsgBoxResult
                    dialresult = MsgBox(MSG_TASK_WARNING_FOR_ONCE_AT, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Auto FTP Manager")
                    If dialresult = MsgBoxResult.Yes Then
                    ElseIf dialresult = MsgBoxResult.No Then
                        Me.Close()
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                ElseIf DateDiff(DateInterval.Second, InvokeDateTime, (Now)) = 0 Then
                    If (InvokeDateTime.Hour < Now.Hour And InvokeDateTime.DayOfWeek = Now.DayOfWeek) Then
                        Dim dialresult As MsgBoxResult
                        dialresult = MsgBox(MSG_TASK_WARNING_FOR_ONCE_AT, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Auto FTP Manager")
                        If dialresult = MsgBoxResult.Yes Then
                        ElseIf dialresult = MsgBoxResult.No Then
                            Me.Close()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    ElseIf (InvokeDateTime.Hour > Now.Hour And Not InvokeDateTime.DayOfWeek = Now.DayOfWeek) Then
                        Dim dialresult As MsgBoxResult
                        dialresult = MsgBox(MSG_TASK_WARNING_FOR_ONCE_AT, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Auto FTP Manager")
                        If dialresult = MsgBoxResult.Yes Then
                        ElseIf dialresult = MsgBoxResult.No Then
                            Me.Close()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    ElseIf (InvokeDateTime.Minute <= Now.Minute And InvokeDateTime.Hour = Now.Hour) And (InvokeDateTime.DayOfWeek = Now.DayOfWeek) Then
                        Dim dialresult As MsgBoxResult
                        dialresult = MsgBox(MSG_TASK_WARNING_FOR_ONCE_AT, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Auto FTP Manager")
                        If dialresult = MsgBoxResult.Yes Then
                        ElseIf dialresult = MsgBoxResult.No Then
                            Me.Close()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    ElseIf (InvokeDateTime.Minute > Now.Minute And InvokeDateTime.Hour = Now.Hour) And (Not InvokeDateTime.DayOfWeek = Now.DayOfWeek) Then
                        Dim dialresult As MsgBoxResult
                        dialresult = MsgBox(MSG_TASK_WARNING_FOR_ONCE_AT, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Auto FTP Manager")
                        If dialresult = MsgBoxResult.Yes Then
                        ElseIf dialresult = MsgBoxResult.No Then
                            Me.Close()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    Else

                    End If
                End If
            End If

            ' m_bIsModify picks between appending a new record and replacing record m_iTaskNumber.
            If (m_bIsModify = False) Then
                AddTask()
            Else
                ModifyTask()
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' A vertical scrollbar's SmallIncrement lowers the text value and SmallDecrement raises it,
    ''' and both stay within Minimum and Maximum. Example: Minimum 2 and SmallChange 1 with text "3"
    ''' gives 3 - 1 = 2, which is above 1, so the text becomes "2". At "2" the test 1 &gt; 1 fails
    ''' and the text stays.
    ''' </summary>
    Private Sub vsbFrequency_Scroll(ByVal eventSender As System.Object, ByVal Eventargs As System.Windows.Forms.ScrollEventArgs) Handles vsbFrequency.Scroll
        Try
            Select Case Eventargs.Type
                Case ScrollEventType.SmallIncrement
                    If (Val(txtCustom.Text) - vsbFrequency.SmallChange) > (vsbFrequency.Minimum - 1) Then
                        txtCustom.Text = CStr(CDbl(txtCustom.Text) - vsbFrequency.SmallChange)
                    End If

                Case ScrollEventType.SmallDecrement
                    If Val(txtCustom.Text) + vsbFrequency.SmallChange < (vsbFrequency.Maximum + 1) Then
                        txtCustom.Text = CStr(CDbl(txtCustom.Text) + vsbFrequency.SmallChange)
                    End If
            End Select
            ' Focus goes back to the text box after each step, so typing and arrow keys keep
            ' acting on the interval.
            txtCustom.Select()

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "vsbFrequency_Scroll"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the summary label in step with the picker. It uses the same wording as the combo
    ''' handlers, with Custom shown as "At Interval(s)".
    ''' </summary>
    Private Sub DtpTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DtpTime.TextChanged
        Try
            Dim szOperation As String
            Dim szWhen As String
            szOperation = Me.cmbOperation.Text.Trim
            If szOperation = "Start Automated Transfer" Then
                szOperation = "Automated Transfer"
            End If
            szWhen = Me.cmbWhen.Text.Trim
            If cmbWhen.Text = "Custom" Then
                szWhen = "At Interval(s)"
            End If

            Me.lblStart.Text = "Starting " & szOperation & " " & szWhen & " On " & Me.DtpTime.Text.Trim()
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the day list for the chosen month: 31 days for the seven long months, 28 for Feb
    ''' and 30 for the rest. It then reselects iDayIndex, which must be below the number of days
    ''' just added.
    ''' </summary>
    Private Sub cmbYearlyMonth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbYearlyMonth.SelectedIndexChanged
        Try
            Dim indx As Short
            cmbYearlyDay.Items.Clear()
            If Me.cmbYearlyMonth.Text.Trim = "Jan" Or Me.cmbYearlyMonth.Text.Trim = "Mar" Or _
             Me.cmbYearlyMonth.Text.Trim = "May" Or Me.cmbYearlyMonth.Text = "Jul" Or Me.cmbYearlyMonth.Text = "Aug" Or _
             Me.cmbYearlyMonth.Text = "Oct" Or Me.cmbYearlyMonth.Text.Trim = "Dec" Then
                indx = 1
                Do While indx <= 31
                    Me.cmbYearlyDay.Items.Add(Format(indx, "00"))
                    Me.cmbYearlyDay.SelectedIndex = 0
                    indx = indx + 1
                Loop
            ElseIf Me.cmbYearlyMonth.Text.Trim = "Feb" Then
                indx = 1
                Do While indx <= 28
                    Me.cmbYearlyDay.Items.Add(Format(indx, "00"))
                    indx = indx + 1
                Loop
            Else
                indx = 1
                Do While indx <= 30
                    Me.cmbYearlyDay.Items.Add(Format(indx, "00"))
                    indx = indx + 1
                Loop
            End If
            cmbYearlyDay.SelectedIndex = iDayIndex
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "cmbYearlyMonth_SelectedIndexChanged"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Updates the summary label and shows only the frame for the chosen schedule type. For Custom,
    ''' the scrollbar minimum becomes 2 and its value follows the text box.
    ''' </summary>
    Private Sub cmbWhen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWhen.SelectedIndexChanged
        Try
            Dim indx As Integer
            Dim szOperation As String
            Dim szWhen As String
            szOperation = Me.cmbOperation.Text.Trim
            If szOperation = "Start Automated Transfer" Then
                szOperation = "Automated Transfer"
            End If
            szWhen = Me.cmbWhen.Text.Trim
            If cmbWhen.Text = "Custom" Then
                szWhen = "At Interval(s)"
            End If
            lblStart.Text = "Starting " & szOperation & " " & szWhen & " On " & Me.DtpTime.Text.Trim()

            If Me.cmbWhen.Text = "Custom" Then
                Me.frCustom.Visible = True
                vsbFrequency.Minimum = 2
                vsbFrequency.Value = Val(Me.txtCustom.Text)
                ' When editing, a Custom unit is still chosen even if none was selected.
                If Me.Text = "Modify Scheduled Task" Then
                    If Me.cmbCustom.SelectedIndex = -1 Then
                        Me.cmbCustom.SelectedIndex = 0
                    End If
                End If
            Else
                Me.frCustom.Visible = False
            End If


            If Me.cmbWhen.Text = "Once at" Then
                Me.fronce.Visible = True
            Else
                Me.fronce.Visible = False
            End If

            If cmbWhen.Text.Trim = "Weekly" Then
                Me.frWeekly.Visible = True
                ' New tasks start with the first weekly choice; when editing, the weekday set by
                ' InitialiseControls is kept.
                If Me.Text <> "Modify Scheduled Task" Then
                    cmbWeekly.SelectedIndex = 0
                End If
            Else
                Me.frWeekly.Visible = False
            End If

            If Me.cmbWhen.Text = "Monthly" Then
                Me.frMonthly.Visible = True
                ' The 01 to 28 list is rebuilt for new tasks, or when nothing is selected. When
                ' editing with a day selected, the list and choice from InitialiseControls are
                ' kept.
                If Me.m_bIsModify = False Or (Me.cmbMonthly.SelectedIndex = -1) Then
                    Me.cmbMonthly.Items.Clear()
                    indx = 1

                    Do While indx <= 28
                        Me.cmbMonthly.Items.Add(Format(indx, "00"))
                        indx = indx + 1
                    Loop
                    Me.cmbMonthly.SelectedIndex = 0
                End If
            Else
                Me.frMonthly.Visible = False
            End If

            If Me.cmbWhen.Text = "Yearly" Then
                Me.frYearly.Visible = True
                ' Choosing a month raises cmbYearlyMonth_SelectedIndexChanged, which fills the day
                ' list.
                If Me.cmbYearlyMonth.SelectedIndex < 0 Then
                    Me.cmbYearlyMonth.SelectedIndex = 0
                End If
            Else
                Me.frYearly.Visible = False
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Updates the summary label and prompt text for the chosen operation. It swaps the profile
    ''' combo for the backup-label combo when backup is chosen and enables or disables OK depending
    ''' on whether a real backup is available.
    ''' </summary>
    Private Sub cmbOperation_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbOperation.SelectedIndexChanged
        Try

            Dim indx As Integer
            Dim BkObj As clsBackupFileHandling
            Dim szOperation As String
            Dim szWhen As String
            szOperation = Me.cmbOperation.Text.Trim
            If szOperation = "Start Automated Transfer" Then
                szOperation = "Automated Transfer"
            End If
            szWhen = Me.cmbWhen.Text.Trim()
            If cmbWhen.Text = "Custom" Then
                szWhen = "At Interval(s)"
            End If
            lblStart.Text = "Starting " & szOperation & " " & szWhen & " On " & Me.DtpTime.Text.Trim()
            Select Case cmbOperation.SelectedIndex

                Case 0  'automated transfer
                    lblProfile.Text = "Profile(s) to schedule"

                Case 1  'backup
                    lblProfile.Text = "Select Backup to schedule"
                Case 2  'cleanup
                    lblProfile.Text = "Profile(s) to schedule"
            End Select


            cmdOK.Enabled = True
            If cmbOperation.SelectedIndex = 1 Then
                'if backupoperation.then backup labels gets visible
                cmbProfiles.Visible = False
                cmbBackupLabels.Visible = True

                ' The labels are loaded from the backup file only once, while the combo is still
                ' empty.
                If cmbBackupLabels.Items.Count = 0 Then
                    Dim lstbackuplabels As ArrayList
                    BkObj = New clsBackupFileHandling
                    lstbackuplabels = BkObj.getBackupList
                    BkObj.closeBackupFile()

                    For indx = 0 To lstbackuplabels.Count - 1
                        Me.cmbBackupLabels.Items.Add(lstbackuplabels.Item(indx))
                    Next indx

                    'backuplabels are retrieved to combobox
                    If Me.cmbBackupLabels.Items.Count > 0 Then
                        Me.cmbBackupLabels.SelectedIndex = 0
                        ' The drop-down width is the font size in points times the label's length.
                        ' An 8.25-point font with a 20-character label gives 165.
                        Me.cmbBackupLabels.DropDownWidth = Me.cmbBackupLabels.Font.SizeInPoints * Me.cmbBackupLabels.Text.Length
                    Else
                        Me.cmdOK.Enabled = False
                    End If
                End If
                ' When the placeholder was added on an earlier selection, Count is no longer 0, so
                ' this test is what keeps OK disabled.
                If Me.cmbBackupLabels.Text = "No Backup present" Then
                    'If no backup is present then ok button is disabled
                    Me.cmdOK.Enabled = False
                End If

                ' When no backups exist, the placeholder item is added after OK has been disabled
                ' above.
                If Me.cmbBackupLabels.Items.Count = 0 Then
                    Me.cmbBackupLabels.Items.Add("No Backup present")
                    Me.cmbBackupLabels.SelectedIndex = Me.cmbBackupLabels.Items.Count - 1
                End If
            Else
                cmbProfiles.Visible = True
                cmbBackupLabels.Visible = False
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "cmbOperation_SelectedIndexChanged"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the warning flag from the current user's registry key. A missing value is written as
    ''' True and True is returned. Any exception returns False; a missing key makes OpenSubKey
    ''' return Nothing, which ends here.
    ''' </summary>
    Private Function getConflictWarningState() As Boolean
        Try
            Dim bFlag As Boolean
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, False)

            If (regkey.GetValue(m_sConflictWarning) IsNot Nothing) Then
                bFlag = CType(regkey.GetValue(m_sConflictWarning), Boolean)
                regkey.Close()
                Return bFlag
            Else
                regkey.Close()
                setConflictWarningFlag(True)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the flag under the current user's key with write access. Errors are ignored, so a
    ''' failed write is silent.
    ''' </summary>
    Private Function setConflictWarningFlag(ByVal bFlag As Boolean)
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
            regkey.SetValue(m_sConflictWarning, bFlag)
            regkey.Close()
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Up maps to SmallDecrement, which raises the interval, and Down maps to SmallIncrement, which
    ''' lowers it, matching the scrollbar's direction. The Enter handler runs first so the previous
    ''' value is recorded.
    ''' </summary>
    Private Sub txtCustom_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtCustom.KeyDown
        Try
            If eventArgs.KeyCode = Keys.Up Then
                vsbFrequency_Enter(Me.vsbFrequency, New EventArgs)
                vsbFrequency_Scroll(Me.vsbFrequency, New ScrollEventArgs(ScrollEventType.SmallDecrement, vsbFrequency.Value - 1))
            ElseIf eventArgs.KeyCode = Keys.Down Then
                vsbFrequency_Enter(Me.vsbFrequency, New EventArgs)
                vsbFrequency_Scroll(Me.vsbFrequency, New ScrollEventArgs(ScrollEventType.SmallIncrement, vsbFrequency.Value + 1))
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "txtCustom_KeyDown"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Only digits and Backspace reach the text box; any other key is marked Handled and is not
    ''' inserted.
    ''' </summary>
    Private Sub txtCustom_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCustom.KeyPress
        Try
            Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
            If KeyAscii <> System.Windows.Forms.Keys.Back Then
                If (eventArgs.KeyChar >= "0" And eventArgs.KeyChar <= "9") = False Then
                    KeyAscii = 0
                End If
            End If
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            Else
                eventArgs.Handled = False
            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "txtCustom_KeyPress"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the interval in range. A value above the scrollbar's maximum is cut to its last digit,
    ''' so 123 becomes 3, and setting Text raises this handler again to check the new value. A value
    ''' at or below the minimum becomes "2". The whole text is then selected, so the next digit
    ''' replaces it.
    ''' </summary>
    Private Sub txtCustom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCustom.TextChanged
        Try
            If txtCustom.Text <> "" Then
                If (Val(txtCustom.Text)) > vsbFrequency.Maximum Then
                    txtCustom.Text = Val(txtCustom.Text) Mod 10
                ElseIf (Val(txtCustom.Text)) <= vsbFrequency.Minimum Then
                    txtCustom.Text = "2"
                End If
                txtCustom.SelectionStart = 0
                txtCustom.SelectionLength = txtCustom.Text.Length
            End If

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "txtCustom_TextChanged"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Selects the whole text on click, so typing replaces the interval rather than adding to it.
    ''' </summary>
    Private Sub txtCustom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCustom.Click
        Try
            If txtCustom.Text <> "" Then
                txtCustom.SelectionStart = 0
                txtCustom.SelectionLength = txtCustom.Text.Length
            End If

        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "txtCustom_Click"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the next-launch text that GatherInput would store, calling CalcLaunches with the
    ''' same arguments for each schedule type. The two routines must stay in step, or the conflict
    ''' check compares a value that differs from what gets saved. It returns Nothing for an
    ''' unmatched schedule type or after an error.
    ''' </summary>
    Public Function GetFollowedUpLaunch() As String
        Try
            Dim FollowedUpLaunch As String

            Select Case Me.cmbWhen.Text
                Case "Once at"
                    Dim ProfileDesc As String
                    ProfileDesc = Format(dtpOnce.Value.Date, "dd/MM/yyyy")

                    Dim szDay As String = dtpOnce.Value.Date.Day
                    If szDay.Length = 1 Then
                        szDay = "0" & szDay
                    End If
                    Dim szMonth As String = dtpOnce.Value.Date.Month
                    If szMonth.Length = 1 Then
                        szMonth = "0" & szMonth
                    End If
                    Dim szYear As String = dtpOnce.Value.Date.Year
                    ProfileDesc = szDay & "/" & szMonth & "/" & szYear
                    Dim Var_hours As String
                    Var_hours = GetTime()
                    FollowedUpLaunch = CalcLaunches(1, ProfileDesc, Var_hours)

                Case "Hourly"
                    Dim Var_hours As String
                    Var_hours = GetTime()
                    FollowedUpLaunch = CalcLaunches(2, Format(Today, "dd/MM/yyyy"), Var_hours)

                Case "Daily"
                    Dim Var_hours As String
                    Var_hours = GetDailyTime()
                    FollowedUpLaunch = CalcLaunches(3, Format(Today, "dd/MM/yyyy"), Var_hours)

                Case "Weekly"
                    Dim VarDayofweek As String
                    If Me.OptSun.Checked = True Then
                        VarDayofweek = 1
                    ElseIf Me.OptMon.Checked = True Then
                        VarDayofweek = 2
                    ElseIf Me.OptTue.Checked = True Then
                        VarDayofweek = 3
                    ElseIf Me.OptWed.Checked = True Then
                        VarDayofweek = 4
                    ElseIf Me.OptThu.Checked = True Then
                        VarDayofweek = 5
                    ElseIf Me.OptFri.Checked = True Then
                        VarDayofweek = 6
                    ElseIf Me.OptSat.Checked = True Then
                        VarDayofweek = 7
                    End If
                    Dim szExtractedTime As String

                    szExtractedTime = GetTime()
                    FollowedUpLaunch = CalcLaunches(4, Format(GetNow(), "dd/MM/yyyy"), szExtractedTime, VarDayofweek)

                Case "Monthly"
                    Dim Var_DayofMonth As String
                    If Me.cmbMonthly.Text.Length = 1 Then
                        Var_DayofMonth = "0" & Me.cmbMonthly.Text
                    Else
                        Var_DayofMonth = cmbMonthly.Text
                    End If
                    Dim Var_hours As String
                    Var_hours = GetTime()
                    ' Same base date as GatherInput's Monthly branch: the chosen day in the
                    ' current month and year.
                    FollowedUpLaunch = CalcLaunches(5, Format(Val(Me.cmbMonthly.Text), "00") & "/" & Format(Month(Today), "00") & "/" & Format(Year(Today), "00"), Var_hours)

                Case "Yearly"
                    Dim Var_hours As String
                    Var_hours = GetTime()
                    FollowedUpLaunch = CalcLaunches(6, Format(Me.cmbYearlyDay.SelectedIndex + 1, "00") & "/" & Format(Me.cmbYearlyMonth.SelectedIndex + 1, "00") & "/" & Format(Year(Today), "0000"), Var_hours)

                Case "Custom"

                    Dim Days, ProfileDesc As String
                    Days = "7"

                    ProfileDesc = Format(Val(CStr(Me.cmbCustom.SelectedIndex)) + 1, "0")
                    Dim Var_hours As String = Format(Val(Me.txtCustom.Text), "00")

                    Dim szLaunchTime As String
                    Dim colonIndex As Integer
                    szLaunchTime = GetTime()
                    colonIndex = szLaunchTime.IndexOf("?")
                    szLaunchTime = szLaunchTime.Substring(0, colonIndex)

                    Dim szTime As String
                    szTime = DtpTime.Text.Trim
                    If DtpTime.Value.Hour >= 12 Then
                        szTime = szTime & ": PM"
                    Else
                        szTime = szTime & ": AM"
                    End If
                    If szTime.IndexOf("PM") <> -1 Then
                        ' As in GatherInput, PM times go to CalcLaunches as unpadded 24-hour
                        ' "H:m:00".
                        szLaunchTime = DtpTime.Value.TimeOfDay.Hours & ":" & DtpTime.Value.TimeOfDay.Minutes & ":00"
                    End If

                    FollowedUpLaunch = CalcLaunches(7, Format(Today, "dd/MM/yyyy"), szLaunchTime, Me.cmbCustom.SelectedIndex + 1, CShort(Val(txtCustom.Text)))

            End Select
            Return FollowedUpLaunch
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "getFolloweduplaunch"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Returns False when there are no enabled tasks. Otherwise it reads the profile behind this
    ''' task, which for a backup is the backup's own profile. It then builds this task's next launch
    ''' in the task list's form and lets IsAnyConflictTaskPresent compare it with the other tasks.
    ''' </summary>
    Private Function IsTaskConflicting() As Boolean
        Try
            If (objTaskList Is Nothing) Then
                Return False
            ElseIf (objTaskList.Length = 0) Then
                Return False
            Else
                Dim ArrFollowedLaunch() As String

                If Me.cmbOperation.SelectedIndex = SYNCHINDEX Or Me.cmbOperation.SelectedIndex = CLEANUPINDEX Then
                    objProfCurrentTask = ProfileRead(GetProfileNameForDesc((Me.cmbProfiles.Text).Trim))
                Else
                    If Me.cmbOperation.SelectedIndex = BACKUPINDEX Then
                        Dim ObjBackup As New clsBackupFileHandling
                        Dim objBackupInfo As New structBackupInfo
                        objBackupInfo = ObjBackup.getBackupInformation(Me.cmbBackupLabels.Text.Trim)
                        ObjBackup.closeBackupFile()
                        objProfCurrentTask = ProfileRead(objBackupInfo.szProfileName)
                    End If
                End If
                ArrFollowedLaunch = Split(GetFollowedUpLaunch, "?")
                ' Fields 0 to 2 of the next launch are joined into "date time" using
                ' frmScheduleManager's time helpers. That matches the form of m_sFollowedLaunch in
                ' the task list. A "once" time that has passed has no next launch ("NoLaunch"),
                ' which the task list writes as "No Launch".
                If ArrFollowedLaunch(0) = "NoLaunch" Then
                    szFollowedupLaunch = "No Launch"
                Else
                    szFollowedupLaunch = ArrFollowedLaunch(0) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(ArrFollowedLaunch(1), ArrFollowedLaunch(2)))
                End If

                Return IsAnyConflictTaskPresent()

            End If
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "IsTaskConflicting"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Lists every other enabled task due at the same next launch. A task conflicts if it has the
    ''' same name and operation, or if IsTwoProfileConflicting reports its profile against this one.
    ''' When any are listed, the dialog decides: Yes saves anyway (False), No cancels the form
    ''' (True), and Cancel keeps the form open (True).
    ''' </summary>
    Private Function IsAnyConflictTaskPresent() As Boolean
        Try
            Dim objConflictTaskListForm As New frmConflictTaskList
            Dim itmConflictTask As System.Windows.Forms.ListViewItem
            Dim i As Integer
            Dim objProfile As udtProfileRec
            Dim szProfileName As String
            If Me.cmbOperation.SelectedIndex = BACKUPINDEX Then
                szProfileName = Me.cmbBackupLabels.Text
            Else
                szProfileName = Me.cmbProfiles.Text
            End If

            m_arrCheckedProfiles = New ArrayList
            ' Task numbers are compared as numbers, so when editing, the task's own stored record
            ' is never listed against itself.
            For i = 0 To UBound(objTaskList)
                If m_bIsModify = True And CDbl(objTaskList(i).m_sTaskNumber) = m_iTaskNumber Then
                    'If the task is currently edited return. That means we need not consider that task for the conflict.
                    Continue For
                End If
                ' The same name with the same operation code is a conflict whenever the launches
                ' match, without comparing profiles.
                If String.Compare(objTaskList(i).m_sTaskname.ToLower.Trim, szProfileName.ToLower.ToLower.Trim) = 0 And _
                    CDbl(objTaskList(i).m_sOperationType) = Me.cmbOperation.SelectedIndex + 1 Then
                    If String.Compare(objTaskList(i).m_sFollowedLaunch.ToLower, szFollowedupLaunch) = 0 Then
                        itmConflictTask = New ListViewItem(objTaskList(i).m_sTaskname)
                        itmConflictTask.SubItems.Add(GetOperationName(CInt(objTaskList(i).m_sOperationType)))
                        objConflictTaskListForm.lstConflictTask.Items.Add(itmConflictTask)
                    End If
                Else
                    If String.Compare(objTaskList(i).m_sFollowedLaunch.ToLower, szFollowedupLaunch) = 0 Then
                        Dim szProfDesc As String
                        ' For a backup task, the backup's profile name is turned into a
                        ' description, so every entry in m_arrCheckedProfiles is a description.
                        If CDbl(objTaskList(i).m_sOperationType) = BACKUPINDEX + 1 Then
                            Dim ObjBackup As New clsBackupFileHandling
                            Dim objBackupInfo As New structBackupInfo
                            objBackupInfo = ObjBackup.getBackupInformation(objTaskList(i).m_sTaskname)
                            ObjBackup.closeBackupFile()
                            szProfDesc = objBackupInfo.szProfileName
                            szProfDesc = GetProfileDescForName(szProfDesc)
                        Else
                            szProfDesc = objTaskList(i).m_sTaskname
                        End If
                        ' Only non-conflicting descriptions are remembered, so each task whose
                        ' profile conflicts is still listed.
                        If Not m_arrCheckedProfiles.Contains(szProfDesc) Then
                            objProfile = ProfileRead(GetProfileNameForDesc(szProfDesc))

                            If IsTwoProfileConflicting(objProfile, objProfCurrentTask) Then
                                itmConflictTask = New ListViewItem(objTaskList(i).m_sTaskname)
                                itmConflictTask.SubItems.Add(GetOperationName(CInt(objTaskList(i).m_sOperationType)))
                                objConflictTaskListForm.lstConflictTask.Items.Add(itmConflictTask)
                            Else
                                m_arrCheckedProfiles.Add(szProfDesc)
                            End If
                        End If
                    End If
                End If
            Next i
            If objConflictTaskListForm.lstConflictTask.Items.Count > 0 Then
                Dim iDialogResult As System.Windows.Forms.DialogResult
                objConflictTaskListForm.Owner = CType(Me, System.Windows.Forms.Form)
                iDialogResult = objConflictTaskListForm.ShowDialog(CType(Me, System.Windows.Forms.IWin32Window))
                objConflictTaskListForm.Dispose()
                ' Any result other than Yes, No or Cancel falls through to False.
                If iDialogResult = System.Windows.Forms.DialogResult.Yes Then
                    Return False
                Else
                    If iDialogResult = System.Windows.Forms.DialogResult.No Then
                        cmdCancel_Click(New Object, New EventArgs)
                        Return True
                    Else
                        If iDialogResult = System.Windows.Forms.DialogResult.Cancel Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "frmTaskScheduler"
                .SubroutineNameForBug = "IsAnyConflictTaskPresent"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Maps the stored operation codes 1, 2 and 3 to their display names; any other value returns
    ''' Nothing.
    ''' </summary>
    Private Function GetOperationName(ByVal iOperType As Integer) As String
        If iOperType = 1 Then
            Return "Automated Transfer"
        Else
            If iOperType = 2 Then
                Return "Backup"
            Else
                If iOperType = 3 Then
                    Return "Cleanup"
                End If
            End If

        End If
    End Function
    ''' <summary>
    ''' Resolves a host name once and caches the first address's text for later calls. A failed
    ''' lookup returns Nothing and is not cached, so the next call tries again.
    ''' </summary>
    Private Function getIPAddress(ByVal szName As String) As String
        If m_hsIPAddresses Is Nothing Then
            m_hsIPAddresses = New Hashtable
        End If
        If m_hsIPAddresses.Contains(szName) Then
            Return CType(m_hsIPAddresses.Item(szName), String)
        Else
            Dim Ips() As System.Net.IPAddress
            Dim host As System.Net.IPHostEntry
            Try
                host = System.Net.Dns.GetHostByName(szName)
                Ips = host.AddressList
                ' Only the first entry of AddressList is kept and returned.
                m_hsIPAddresses.Add(szName, Ips(0).ToString)
                Return Ips(0).ToString
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
End Class
End Namespace
