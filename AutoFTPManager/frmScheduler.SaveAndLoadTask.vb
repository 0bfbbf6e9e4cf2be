' Builds, saves and reloads one scheduler task as a "?"-separated record in the task file named by
' g_sTaskFileName. The first line of that file holds the task count, and each later line holds one
' task; every line passes through CryptString, with True when writing and False when reading.
' ModifyTask calls GatherInput to turn the form's controls into a record, then rewrites the whole
' file with that record in place of line m_iTaskNumber. InitialiseControls goes the other way: it
' reads the line for m_iTaskNumber and sets the controls from it. The two timer helpers fill the
' time boxes with the current time. Each method catches its own exceptions and reports them in a
' modal frmSendError dialog instead of passing them on.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Diagnostics
Imports AFMUIL.cWinControls
Imports AFMUIL.uilButton

#End Region

Namespace AutoFTPManager
Partial Friend Class frmScheduler
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True only after the whole file has been written back. It returns the default False
    ''' when GatherInput yields Nothing or when any exception reaches the outer handler.
    ''' </summary>
    Private Function ModifyTask() As Boolean
        Dim oTaskFile As New cAsyncFile
        Dim TaskInput As String
        Dim iTaskFIleNum As Integer
        Dim OpenSuccess As Boolean
        Dim szTaskHistory() As String
        Dim shTasks As Short
        Dim i As Short

        Try

            TaskInput = Me.GatherInput(m_iTaskNumber)
            ' GatherInput has already shown its own error dialog when it returns Nothing, so
            ' leaving here keeps the file unchanged.
            If TaskInput Is Nothing Then Exit Function


            iTaskFIleNum = FreeFile()

            'READ ENTIRE SCHEDULER FILE
            OpenSuccess = False
            ' Retries with no delay and no limit for as long as Open throws an IOException; any
            ' other exception falls through to the outer handler.
            While OpenSuccess = False
                Try
                    iTaskFIleNum = FreeFile()
                    oTaskFile.Open(g_sTaskFileName, FileMode.Open)

                    OpenSuccess = True
                Catch excep As IOException
                    OpenSuccess = False
                End Try
            End While

            Dim strTemp As String
            ' Val turns a non-numeric or empty count into 0.
            strTemp = CryptString(oTaskFile.ReadLine, False) 'the first line holds the number of tasks

            shTasks = Val(strTemp)

            ' A count of 0 skips the read, so szTaskHistory is never allocated.
            If shTasks > 0 Then


                ' The upper bound of shTasks + 1 leaves slot 0 unused, so the task on the second
                ' line of the file lands at index 1 and each index equals its task number.
                ReDim szTaskHistory(shTasks + 1)
                'read the remaining lines and store them in array

                i = 1
                While oTaskFile.EOF = False
                    strTemp = CryptString(oTaskFile.ReadLine, False)
                    szTaskHistory(i) = strTemp
                    i = i + 1
                End While

            End If


            ' The file must be closed before it is reopened with FileMode.Create, which empties
            ' it. From here on, szTaskHistory is the only copy of the other tasks.
            oTaskFile.Close()

            'open file again
            OpenSuccess = False
            While OpenSuccess = False
                Try
                    iTaskFIleNum = FreeFile()
                    oTaskFile.Open(g_sTaskFileName, FileMode.Create)
                    OpenSuccess = True
                Catch excep As IOException
                    OpenSuccess = False

                End Try

            End While


            'write file back again
            oTaskFile.PrintLine(CryptString(Trim(Str(shTasks)), True))
            For i = 1 To m_iTaskNumber - 1
                oTaskFile.PrintLine(CryptString(szTaskHistory(i), True))

            Next i

            'write the modified task . . . . 

            oTaskFile.PrintLine(CryptString(Trim(Str(m_iTaskNumber)) & "?" & TaskInput, True))


            'now write all that needs to be written
            'back into the file....
            For i = (m_iTaskNumber + 1) To shTasks
                oTaskFile.PrintLine(CryptString(szTaskHistory(i), True))

            Next

            oTaskFile.Close()
            Return True

        Catch excep As System.Exception
            ' Closing in the handler releases the file if the failure came after it was opened;
            ' the function then returns False.
            oTaskFile.Close()
            Dim errorBug As New frmSendError

            With errorBug
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "ModifyTask"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With

            errorBug.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Builds the record from the controls without touching the file. An iTaskNumber of 0, the
    ''' default, means a new task that carries no state field at the end.
    ''' </summary>
    Private Function GatherInput(Optional ByVal iTaskNumber As Short = 0) As String
        Dim iMonth As Short
        Dim sBackupLabels As String
        Dim sTimeParam As String
        Dim sTaskRecord As String
        Dim sFreq As String
        Dim sParam1 As String
        Dim sParam2 As String
        Dim sEnabled As String
        Dim sTempDir As String
        Dim szAllTempDirs() As String
        Dim prevLaunch As String

        Try
            ' A new task has never run, so it stores "NA" as its previous launch. A modified task
            ' keeps the value GetPrevLaunch returns for it.
            If m_bIsModify = False Then
                prevLaunch = "NA"
            Else
                prevLaunch = GetPrevLaunch(iTaskNumber)
            End If

            ' Operation index 1 takes its directories from cmbBackupLabels; every other index uses
            ' the profile name.
            If Me.cmbOperation.SelectedIndex <> 1 Then
                sTempDir = Me.cmbProfiles.Text
            Else
                sBackupLabels = Me.cmbBackupLabels.Text
                ' Rejoining the parts with "#" keeps "?" free as the record separator, so "A?B?C"
                ' is stored as "A#B#C".
                szAllTempDirs = Split(sBackupLabels, "?")

                'copy all the dirs names to: sTempDir

                For iMonth = LBound(szAllTempDirs) To UBound(szAllTempDirs) - 1
                    sTempDir = sTempDir & szAllTempDirs(iMonth) & "#"
                Next iMonth
                'Now add the last dir....
                sTempDir = sTempDir & szAllTempDirs(UBound(szAllTempDirs))
            End If

            'GET WHAT TYPE OF OPERATION DOES IT PERFORM
            Select Case Me.cmbOperation.SelectedIndex
                ' sEnabled stores the operation as index + 1. An index outside 0–2 leaves it
                ' Nothing.
                Case 0
                    sEnabled = "1"
                Case 1
                    sEnabled = "2"
                Case 2
                    sEnabled = "3"
            End Select

            ' An Indeterminate check state leaves sParam1 Nothing.
            Select Case Me.chkEnabled.CheckState
                Case System.Windows.Forms.CheckState.Checked
                    sParam1 = "1"
                Case System.Windows.Forms.CheckState.Unchecked
                    sParam1 = "0"
            End Select

            'GET FREQUENCY OF OPERATION
            Select Case Me.cmbWhen.Text
                ' The match is on the exact item text. Any other text leaves sTaskRecord empty.
                Case "Once at...."
                    sFreq = "1"
                    'get THE ONCE DATE HERE. . 

                    sParam2 = Format(Me.dtpOnce.Value.Date, "dd/MM/yyyy")

                    ' Builds the date by hand as two-digit day, two-digit month and four-digit
                    ' year, replacing the Format result above. Day 5 of month 3 gives "05/03/"
                    ' followed by the year.
                    Dim sDay As String
                    Dim sMonth As String
                    Dim sYear As String

                    sDay = Me.dtpOnce.Value.Date.Day
                    If sDay.Length = 1 Then sDay = "0" & sDay

                    sMonth = Me.dtpOnce.Value.Date.Month
                    If sMonth.Length = 1 Then sMonth = "0" & sMonth

                    sYear = Me.dtpOnce.Value.Date.Year

                    sParam2 = sDay & "/" & sMonth & "/" & sYear

                    sTimeParam = Me.GetTime()
                    ' The record holds the directory, operation, enabled flag and "1", then the
                    ' converted date and GetTime's result, then the previous launch and
                    ' CalcLaunches' result.
                    sTaskRecord = CType(sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & CvrtToMnthPrfxDate(sParam2) & "?" & sTimeParam & "?" & prevLaunch & "?" & CalcLaunches(1, sParam2, sTimeParam, 0, 0), String)
                Case "Hourly"
                    sFreq = "2"
                    ' Hourly stores no schedule field, so its previous launch sits at field 5 of
                    ' the stored line.
                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & prevLaunch & "?" & CalcLaunches(2, Format(Today, "dd/MM/yyyy"), "", 0, 0)
                Case "Daily"
                    sFreq = "3"
                    sTimeParam = Me.GetDailyTime()
                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & sTimeParam & "?" & prevLaunch & "?" & CalcLaunches(3, Format(Today, "dd/MM/yyyy"), sTimeParam, 0, 0)
                Case "Weekly"
                    sFreq = "4"
                    ' Weekly stores the weekday index plus one, so index 2 gives "3". CalcLaunches
                    ' receives that same number.
                    sTimeParam = Format(Me.cmbWeekly.SelectedIndex + 1, "0")
                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & sTimeParam & "?" & prevLaunch & "?" & CalcLaunches(4, Format(GetNow(), "dd/MM/yyyy"), "", (Me.cmbWeekly.SelectedIndex + 1), 0)
                Case "Monthly"
                    sFreq = "5"
                    Dim sDay As String
                    ' A one-character day such as "7" is stored as "07". CalcLaunches gets that
                    ' day with the current month and year.
                    If Me.cmbMonthly.Text.Length = 1 Then
                        sDay = "0" & Me.cmbMonthly.Text
                    Else
                        sDay = Me.cmbMonthly.Text
                    End If

                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & sDay & "?" & prevLaunch & "?" & CalcLaunches(5, Format(Val(Me.cmbMonthly.Text), "00") & "/" & Format(Month(Today), "00") & "/" & Format(Year(Today), "00"), "", 0, 0)
                Case "Yearly"
                    sFreq = "6"
                    ' The record stores the month before the day, but the date passed to
                    ' CalcLaunches is day/month/year.
                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & Format((Me.cmbYearlyMonth.SelectedIndex + 1), "00") & "?" & Format((Me.cmbYearlyDay.SelectedIndex + 1), "00") & "?" & prevLaunch & "?" & CalcLaunches(6, Format((Me.cmbYearlyDay.SelectedIndex + 1), "00") & "/" & Format((Me.cmbYearlyMonth.SelectedIndex + 1), "00") & "/" & Format(Year(Today), "0000"), "", 0, 0)
                Case "Custom...."
                    sFreq = "7"
                    'when u r saving everything list box selected item is practically redundent,
                    'since abtellayer sahi karte rahenge. just save the selected index by adding one
                    'to it, since indexing starts from 0.
                    sParam2 = Format(Val(Me.cmbCustom.SelectedIndex) + 1, "0")

                    ' "5" becomes "05", and non-numeric text gives "00".
                    sTimeParam = Format(Val(Me.txtCustom.Text), "00")

                    ' The time passed to CalcLaunches is unpadded, so 9:05:03 becomes "9:5:3".
                    sTaskRecord = sTempDir & "?" & sEnabled & "?" & sParam1 & "?" & sFreq & "?" & sParam2 & "?" & sTimeParam & "?" & prevLaunch & "?" & CalcLaunches(7, Format(Today, "dd/MM/yyyy"), Trim(Str(TimeOfDay.Hour)) & ":" & Trim(Str(TimeOfDay.Minute)) & ":" & Trim(Str(TimeOfDay.Second)), (Me.cmbCustom.SelectedIndex + 1), Val(Me.txtCustom.Text))

            End Select

            ' When a task number is given, both branches append the NOTINVOKED state. A new task
            ' with number 0 gets the record alone.
            If iTaskNumber > 0 Then
                If GetStateString(iTaskNumber) = Trim(Str(SchedulerStates.NOTINVOKED)) Then
                    GatherInput = sTaskRecord & "?" & Trim(Str(SchedulerStates.NOTINVOKED))
                Else
                    'Choose the formatted string....
                    GatherInput = sTaskRecord & "?" & Trim(Str(SchedulerStates.NOTINVOKED))
                End If
            Else
                GatherInput = sTaskRecord
            End If

        Catch excep As System.Exception
            ' After the dialog the function returns Nothing, and the task is not saved.
            Dim errorBug As New frmSendError
            With errorBug
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "GatherInput"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With

            errorBug.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Restores the controls from the stored line of task m_iTaskNumber. Field 0 of that line is
    ''' the task number that ModifyTask prefixes, so the record's own fields start at index 1.
    ''' </summary>
    Private Sub InitialiseControls()
        Dim sParts() As String
        Dim lPosition As Integer
        Dim iCount As Short
        Dim oFile As cAsyncFile
        Dim ReadStr As String
        Dim sFields() As String
        Dim dFrequency As Double
        Dim Index_N As Short

        Try
            ' Twelve empty slots let short records be read at fixed indexes; the array grows below
            ' when a record has more parts.
            ReDim sFields(11)

            oFile = New cAsyncFile

            ' Both timers stay off while the values are loaded; the helpers below switch them on
            ' again.
            Me.tmrDaily.Enabled = False
            Me.tmrTime.Enabled = False

            'TEMP EXP: SO NO INDEX ERROR TAKES PLACE
            Me.cmbProfiles.SelectedIndex = 0

            'OPEN THE FILE THE NORMAL WAY....
            lPosition = FreeFile()
            Dim openSuccess As Boolean
            openSuccess = False
            While openSuccess = False
                Try
                    lPosition = FreeFile()
                    oFile.Open(g_sTaskFileName, FileMode.Open)
                    openSuccess = True
                Catch excep As IOException
                    openSuccess = False
                End Try

            End While
            For Index_N = 1 To m_iTaskNumber + 1
                ReadStr = CryptString(oFile.ReadLine, False)
            Next

            oFile.Close()

            sParts = Split(ReadStr, "?")
            ' More than twelve parts means UBound is at least 12.
            If UBound(sParts) >= sFields.Length() Then
                ReDim sFields(UBound(sParts))
            End If

            For Index_N = LBound(sParts) To UBound(sParts)
                sFields(Index_N) = sParts(Index_N)
            Next Index_N

            ' Operation codes 1–3 map back to indexes 0–2.
            Me.cmbOperation.SelectedIndex = Val(sFields(2)) - 1  'EXPERIMENATL

            ' The stored "0" or "1" is Unchecked or Checked.
            Me.chkEnabled.CheckState = Val(sFields(3))


            ' If no item matches, the index set to 0 above remains; if several match, the last one
            ' wins.
            For Index_N = 0 To cmbProfiles.Items.Count - 1
                If sFields(1) = cmbProfiles.Items(Index_N) Then
                    cmbProfiles.SelectedIndex = Index_N
                End If
            Next Index_N

            For Index_N = 0 To cmbBackupLabels.Items.Count - 1
                If sFields(1) = cmbBackupLabels.Items(Index_N) Then
                    cmbBackupLabels.SelectedIndex = Index_N
                End If
            Next Index_N

            ' Each branch matches a frequency code written by GatherInput.
            dFrequency = Val(sFields(4))
            If dFrequency = 1 Then
                Me.frOnce.Visible = True
                sParts = Split(sFields(5), "/")

                Dim sDateParts() As String
                sDateParts = sFields(5).Split("/"c)

                ' The first part is taken as the month, the second as the day and the third as the
                ' year.
                Me.dtpOnce.Value = New Date(CType(sDateParts(2), Integer), CType(sDateParts(0), Integer), CType(sDateParts(1), Integer))

                Me.iDayIndex = CType(Val(sParts(0)) - 1, Short) 'EXPERIMENTAL
                ' Field 6 gives hours, minutes and seconds, and field 7 fills the fourth box. The
                ' time therefore takes two "?"-separated fields, just as the timer helpers split
                ' their 12-hour string at "?".
                sParts = Split(sFields(6), ":")
                Me._txtTime_0.Text = sParts(0)
                Me._txtTime_1.Text = sParts(1)
                Me._txtTime_2.Text = sParts(2)
                Me._txtTime_3.Text = sFields(7)
                ' Only the daily helper is called here, because the once helper would overwrite
                ' the boxes just loaded.
                Call InitiliazeDailyTimer(True)
            ElseIf dFrequency = 2 Then  'IT IS HOURLY - HOURLY takes no input params
                Call InitiliazeDailyTimer(True)
                Call InitiliazeOnceTimer(True)
            ElseIf dFrequency = 3 Then  'IT IS DAILY
                Me.frDaily.Visible = True
                sParts = Split(sFields(5), ":")            'hh:min:sec 12 hour format
                Me._txtTime_4.Text = sParts(0)
                Me._txtTime_5.Text = sParts(1)
                Me._txtTime_6.Text = sParts(2)
                Me._txtTime_7.Text = sFields(6)
                ' Only the once helper is called here, for the same reason: the daily boxes keep
                ' the loaded time.
                Call InitiliazeOnceTimer(True)
            ElseIf dFrequency = 4 Then
                Call InitiliazeDailyTimer(True)
                Call InitiliazeOnceTimer(True)
            ElseIf dFrequency = 5 Then
                Call Me.InitiliazeDailyTimer(True)
                Call InitiliazeOnceTimer(True)
                Me.frMonthly.Visible = True
                ' The items run from "01" to "28", so the index is the day minus one.
                For iCount = 1 To 28
                    Me.cmbMonthly.Items.Add(Format(iCount, "00"))
                Next iCount
                Me.cmbMonthly.SelectedIndex = Val(sFields(5)) - 1
                ' sParts still holds the whole split record here, so sParts(5) is the same day field
                ' as sFields(5).
                Me.iDayIndex = CType(sParts(5), Short) 'EXPERIMENTAL

            ElseIf dFrequency = 6 Then
                Me.frWeekly.Visible = True
                Call InitiliazeDailyTimer(True)
                Call InitiliazeOnceTimer(True)
                Me.frYearly.Visible = True
                ' sParts is still the whole split record. Field 5 is the month and field 6 the day,
                ' in the order GatherInput writes them.
                Me.cmbYearlyMonth.SelectedIndex = Val(sParts(5)) - 1
                ' "07" gives index 6.
                Me.cmbYearlyDay.SelectedIndex = CType(sParts(6), Double) - 1
            ElseIf dFrequency = 7 Then
                Me.frCustom.Visible = True
                Call InitiliazeDailyTimer(True)
                Call InitiliazeOnceTimer(True)
                ' Field 5 is the stored list index plus one, and field 6 the custom number.
                Me.cmbCustom.SelectedIndex = Val(sFields(5)) - 1
                Me.txtCustom.Text = sFields(6)
            End If
            ' The order of cmbWhen's items must match codes 1–7, since the index is set to the
            ' code minus one.
            Me.cmbWhen.SelectedIndex = Val(sFields(4)) - 1
            ' For a weekly task, field 5 holds the weekday number 1–7.
            If Me.cmbWeekly.Visible = True Then Me.cmbWeekly.SelectedIndex = Val(sFields(5)) - 1

        Catch excep As System.Exception

            Dim errorBug As New frmSendError
            With errorBug
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "InitialiseControls"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With

            errorBug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the current time as "HH:mm:ss", for example "14:05:09", then passes it through
    ''' CvrtTo12HrCLk. Hours and minutes come from the ":" split, and the third part is split at "?"
    ''' into seconds and the remaining part. A result without that shape raises an index error,
    ''' which the handler reports.
    ''' </summary>
    Private Sub InitiliazeDailyTimer(ByVal bEnableTimer As Boolean)

        Dim Time As Object

        Try
            Time = CvrtTo12HrCLk(CType(Format(Hour(Now), "00") & ":" & Format(Minute(Now), "00") & ":" & Format(Second(Now), "00"), String))

            Time = Split(CType(Time, String), ":")
            Me._txtTime_4.Text = CType(Time, Object)(0)
            Me._txtTime_5.Text = CType(Time, Object)(1)
            Time = Split(CType(Time, Object)(2), "?")
            Me._txtTime_6.Text = CType(Time, Object)(0)
            Me._txtTime_7.Text = CType(Time, Object)(1)

            ' tmrDaily follows the argument.
            Me.tmrDaily.Enabled = bEnableTimer
        Catch excep As System.Exception
            Dim errorBug As New frmSendError
            With errorBug
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "InitiliazeDailyTimer"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With

            errorBug.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Puts the current time into the four once boxes in the same way as InitiliazeDailyTimer, then
    ''' starts tmrTime.
    ''' </summary>
    Private Sub InitiliazeOnceTimer(ByVal bEnableTimer As Boolean)

        Dim Time As Object

        Try

            Time = CvrtTo12HrCLk(CType(Format(Hour(Now), "00") & ":" & Format(Minute(Now), "00") & ":" & Format(Second(Now), "00"), String))

            Time = Split(CType(Time, String), ":")
            Me._txtTime_0.Text = CType(Time, Object)(0)
            Me._txtTime_1.Text = CType(Time, Object)(1)
            Time = Split(CType(Time, Object)(2), "?")
            Me._txtTime_2.Text = CType(Time, Object)(0)
            Me._txtTime_3.Text = CType(Time, Object)(1)

            Me.tmrTime.Enabled = True
        Catch excep As System.Exception
            Dim errorBug As New frmSendError
            With errorBug
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "InitiliazeOnceTimer"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With

            errorBug.ShowDialog()
        End Try
    End Sub

    Private Function ValidateTaskInputs() As Boolean

    End Function
End Class
End Namespace
