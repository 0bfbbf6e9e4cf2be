' Drives a scheduling dialog in which the user picks how often a task runs (once, daily, weekly,
' monthly, yearly or custom) and the time it runs at. The When combo decides which option frame is
' visible. Two sets of four text boxes hold hour, minute, second and AM/PM for the once-at and
' daily times; each set has a timer that advances it like a clock and a vertical scroll bar that
' steps the box that last had focus. Entering a box records its index in iTextIndex and sets the
' bar's range, and the Change handlers read that index and stop the clock. OK either appends a new
' task to the task file or modifies one, may warn about conflicts with scheduled entries in the
' main list, and then closes the dialog with OK.
Option Strict Off
Option Explicit On
Namespace AutoFTPManager
Partial Friend Class frmScheduler
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Ticks drive the daily clock in _txtTime_4 to _txtTime_7; vsbDaily_Change turns it off once
	''' the user edits a daily field.
	''' </summary>
	Public WithEvents tmrDaily As System.Windows.Forms.Timer
	''' <summary>
	''' Steps the daily field whose index is in iTextIndex (4 to 7); txtTime_Enter resets its
	''' Minimum and Maximum for each field.
	''' </summary>
	Public WithEvents vsbDaily As System.Windows.Forms.VScrollBar
	''' <summary>
	''' _txtTime_4 to _txtTime_7 hold the daily time as hours, minutes, seconds and AM or PM, in
	''' that order by suffix.
	''' </summary>
	Public WithEvents _txtTime_7 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_4 As System.Windows.Forms.TextBox
	Public WithEvents frDaily As System.Windows.Forms.GroupBox
	Public WithEvents vsbChangeTime As System.Windows.Forms.VScrollBar
	''' <summary>
	''' _txtTime_0 to _txtTime_3 hold the once-at time in the same hour, minute, second, AM/PM
	''' order; GetTime joins them.
	''' </summary>
	Public WithEvents _txtTime_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtTime_3 As System.Windows.Forms.TextBox
	''' <summary>
	''' Advances the once-at clock; vsbChangeTime_Change disables it after a user edit.
	''' </summary>
	Public WithEvents tmrTime As System.Windows.Forms.Timer
	Public WithEvents frOnce As System.Windows.Forms.GroupBox
	Public WithEvents cmbYearlyDay As System.Windows.Forms.ComboBox
	Public WithEvents cmbYearlyMonth As System.Windows.Forms.ComboBox
	Public WithEvents frYearly As System.Windows.Forms.GroupBox
	Public WithEvents cmbMonthly As System.Windows.Forms.ComboBox
	Public WithEvents frMonthly As System.Windows.Forms.GroupBox
	''' <summary>
	''' Minimum is set to 2 when Custom is chosen, and the value is then taken from txtCustom.
	''' </summary>
	Public WithEvents vsbFrequency As System.Windows.Forms.VScrollBar
	Public WithEvents txtCustom As System.Windows.Forms.TextBox
	Public WithEvents cmbCustom As System.Windows.Forms.ComboBox
	Public WithEvents frCustom As System.Windows.Forms.GroupBox
	Public WithEvents cmbWeekly As System.Windows.Forms.ComboBox
	Public WithEvents frWeekly As System.Windows.Forms.GroupBox
	Public WithEvents cmbWhen As System.Windows.Forms.ComboBox

	''' <summary>
	''' When this is 1, cmdOK_Click skips the scan of the main list for conflicting scheduled tasks.
	''' </summary>
	Friend taskcount As Long
	'-- 0 - Once at..., 1 - Daily, 2 - Monthly, 3 - Yearly.......Holds index of selected "When" combo item.
	Dim iTextIndex As Short
	''' <summary>
	''' Seconds counter for tmrTime, kept separately because _txtTime_2 only displays it; it wraps
	''' from 59 to 0.
	''' </summary>
	Dim iSeconds As Short
	''' <summary>
	''' Same role as iSeconds, but for tmrDaily and _txtTime_6.
	''' </summary>
	Dim iSecs As Short
	''' <summary>
	''' Index selected in cmbYearlyDay each time the month list refills its days.
	''' </summary>
	Dim iDayIndex As Short
	''' <summary>
	''' Value of vsbDaily recorded when the bar gets focus; vsbDaily_Change compares the new value
	''' with it to choose the step direction.
	''' </summary>
	Dim iDailyPrevVal As Integer
	''' <summary>
	''' Same baseline as iDailyPrevVal, but for vsbChangeTime.
	''' </summary>
	Dim iChangePrevVal As Integer
	''' <summary>
	''' True makes OK call ModifyTask instead of AddTask, and keeps the loaded Monthly and Weekly
	''' selections from being reset.
	''' </summary>
	Public m_bIsModify As Boolean
	'--- When user selects a value from the combo box.
	Private Sub cmbWhen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			Dim i As Short
			'----------------------------------------------------------------------------------------------------------------
			If cmbWhen.Text = "Custom...." Then
				frCustom.Visible = True
				vsbFrequency.Minimum = 2
				' The frequency bar takes the count already typed; its Minimum of 2 is applied
				' first.
				vsbFrequency.Value = Val(txtCustom.Text)
				If Me.Text = "Modify Scheduled Task" Then
					' In modify mode an empty unit selection is replaced with the first item, so a
					' loaded task always shows a unit.
					If cmbCustom.SelectedIndex = - 1 Then cmbCustom.SelectedIndex = 0
				End If
			Else
				frCustom.Visible = False
			End If
			'--------------------------------------------------------------------------------------------------------------------
			If cmbWhen.Text = "Once at...." Then
				frOnce.Visible = True
			Else
				frOnce.Visible = False
			End If
			'---------------------------------------------------------------------------------------------------------------------
			If cmbWhen.Text = "Weekly" Then
				frWeekly.Visible = True
				' New tasks start on the first weekday entry; in modify mode the day loaded from
				' the task is kept.
				If Me.Text <> "Modify Scheduled Task" Then cmbWeekly.SelectedIndex = 0
			Else
				frWeekly.Visible = False
			End If
			'----------------------------------------------------------------------------------------------------------------------------
			If cmbWhen.Text = "Daily" Then
				frDaily.Visible = True
			Else
				frDaily.Visible = False
			End If
			'----------------------------------------------------------------------------------------------------------------------------
			If cmbWhen.Text = "Monthly" Then
				frMonthly.Visible = True
				' VB's Or evaluates both sides. The list is rebuilt for a new task, or in modify
				' mode only when no day is selected, so a loaded day survives.
				If Not m_bIsModify Or cmbMonthly.SelectedIndex = - 1 Then
					cmbMonthly.Items.Clear()
					' Days stop at 28, and every month has each of them, so a monthly task never
					' names a missing day.
					For i = 1 To 28
						cmbMonthly.Items.Add(Format(i, "00"))
					Next 
					cmbMonthly.SelectedIndex = 0
				End If
			Else
				frMonthly.Visible = False
			End If
			If cmbWhen.Text = "Yearly" Then
				frYearly.Visible = True
				' Picking the first month when none is selected raises the month list's
				' SelectedIndexChanged, which fills the day list.
				If cmbYearlyMonth.SelectedIndex < 0 Then
					cmbYearlyMonth.SelectedIndex = 0
				End If
			Else
				frYearly.Visible = False
			End If
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            ' Every handler in this form reports failures this way. It fills frmSendError with the
            ' method name, message, stack trace and source, shows it modally, and then returns
            ' without rethrowing.
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "cmbWhen_SelectedIndexChanged"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub cmbYearlyMonth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			Dim i As Short
			' Clearing first means the day list always matches the month just chosen and never
			' keeps days from earlier picks.
			cmbYearlyDay.Items.Clear()
			' Seven 31-day months are tested by their abbreviations; any other text except Feb,
			' including an empty one, falls to the 30-day branch.
			If cmbYearlyMonth.Text = "Jan" Or cmbYearlyMonth.Text = "Mar" Or cmbYearlyMonth.Text = "May" Or cmbYearlyMonth.Text = "Jul" Or cmbYearlyMonth.Text = "Aug" Or cmbYearlyMonth.Text = "Oct" Or cmbYearlyMonth.Text = "Dec" Then
				For i = 1 To 31
					cmbYearlyDay.Items.Add(Format(i, "00"))
					cmbYearlyDay.SelectedIndex = 0
				Next 
			ElseIf cmbYearlyMonth.Text = "Feb" Then 
				' February always gets 28 days; leap years are not considered.
				For i = 1 To 28
					cmbYearlyDay.Items.Add(Format(i, "00"))
				Next 
			Else
				For i = 1 To 30
					cmbYearlyDay.Items.Add(Format(i, "00"))
				Next 
			End If
			' iDayIndex must be below the new item count, for example under 28 after Feb, or this
			' line throws and the handler below reports it.
			cmbYearlyDay.SelectedIndex = iDayIndex
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "cmbYearlyMonth_SelectedIndexChanged"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' Setting DialogResult before Close lets the caller that opened the dialog see Cancel.
			Me.DialogResult = Windows.Forms.DialogResult.Cancel
			Me.Close()
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "cmdCancel_Click"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			Dim i As Integer
			Dim ConflictObj As frmConflictMsg

			'------------------------------------------------------------------------------------------------------------------------
			_txtTime_2.Text = "00"
			'--------------------------------------------------------------------------------------------------------------------------
			_txtTime_6.Text = "00"
			' The seconds boxes were zeroed just above, so saved times fall on whole minutes. A
			' False from AddTask or ModifyTask leaves the dialog open for correction.
			If Not m_bIsModify Then
				If Not AddTask() Then Exit Sub
			Else
				If Not ModifyTask() Then Exit Sub
			End If
			' With a single task there is nothing for it to conflict with, so the list scan is
			' skipped.
			If taskcount = 1 Then
				GoTo out
			Else
				' Looks for the first row whose fifth column reads Scheduled. The loop jumps out
				' on that first match, so at most one conflict dialog appears, and only when
				' getConflictWarningState returns True.
				For i = 0 To frmMain.lstP.Items.Count - 1
					If frmMain.lstP.Items.Item(i).SubItems(4).Text = "Scheduled" Then
						If getConflictWarningState() Then
							ConflictObj = New frmConflictMsg
							ConflictObj.ShowDialog()
						End If
						GoTo out
					End If
				Next 
			End If
out: 
			' Reached on every path that saved the task, so the caller sees OK only after AddTask
			' or ModifyTask succeeded.
			Me.DialogResult = Windows.Forms.DialogResult.OK
			Me.Close()
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "cmdOK_Click"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub tmrDaily_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' Worked example: at 11:59:59 AM the next tick makes iSecs 60. Seconds reset to 0,
			' minutes go from 60 to 00, hours go from 11 to 12 and AM flips to PM, giving 12:00:00
			' PM.
			iSecs = iSecs + 1
			If iSecs > 59 Then
				iSecs = 0
				_txtTime_5.Text = Format(Val(_txtTime_5.Text) + 1, "00")
				If Val(_txtTime_5.Text) > 59 Then
					_txtTime_5.Text = Format(0, "00")
					_txtTime_4.Text = Format(Val(_txtTime_4.Text) + 1, "00")
					' AM/PM flips when the hour reaches 12, not when it passes 12, as on a 12-hour
					' clock; 12 is rewritten to keep two digits.
					If Val(_txtTime_4.Text) = 12 Then
						_txtTime_4.Text = Format(12, "00")
						If _txtTime_7.Text = "AM" Then
							_txtTime_7.Text = "PM"
						Else
							_txtTime_7.Text = "AM"
						End If
					End If
					' The hour after 12 gives 13, which wraps to 01 without touching AM/PM, so
					' 12:59 PM becomes 01:00 PM.
					If Val(_txtTime_4.Text) > 12 Then _txtTime_4.Text = Format(1, "00")
				End If
			End If
            ' The box is rewritten on every tick, so the displayed seconds follow iSecs even when
            ' no minute rolls over.
            _txtTime_6.Text = Format(iSecs, "00")
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "tmrDaily_Tick"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub tmrTime_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' Same rollover as tmrDaily_Tick, but for the once-at boxes _txtTime_0 to _txtTime_3
			' and the counter iSeconds.
			iSeconds = iSeconds + 1
			If iSeconds > 59 Then
				iSeconds = 0
				_txtTime_1.Text = Format(Val(_txtTime_1.Text) + 1, "00")
				If Val(_txtTime_1.Text) > 59 Then
					_txtTime_1.Text = Format(0, "00")
					_txtTime_0.Text = Format(Val(_txtTime_0.Text) + 1, "00")
					If Val(_txtTime_0.Text) = 12 Then
						_txtTime_0.Text = Format(12, "00")
						If _txtTime_3.Text = "AM" Then
							_txtTime_3.Text = "PM"
						Else
							_txtTime_3.Text = "AM"
						End If
					End If
					If Val(_txtTime_0.Text) > 12 Then _txtTime_0.Text = Format(1, "00")
				End If
			End If
			_txtTime_2.Text = Format(iSeconds, "00")
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "tmrTime_Tick"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub txtTime_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short
		Try
			Dim PrevScrolBarValue As Short
			' Maps the focused box to 0 to 7. A sender that matches none leaves Index at 0, so the
			' once-at hour range is applied.
			If eventSender Is _txtTime_0 Then
				Index = 0
			Else
				If eventSender Is _txtTime_1 Then
					Index = 1
				Else
					If eventSender Is _txtTime_2 Then
						Index = 2
					Else
						If eventSender Is _txtTime_3 Then
							Index = 3
						Else
							If eventSender Is _txtTime_4 Then
								Index = 4
							Else
								If eventSender Is _txtTime_5 Then
									Index = 5
								Else
									If eventSender Is _txtTime_6 Then
										Index = 6
									Else
										If eventSender Is _txtTime_7 Then
											Index = 7
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If
			iTextIndex = Index
			PrevScrolBarValue = vsbChangeTime.Value
			' Each range is one wider than the valid values on both sides, because the Change
			' handlers accept only values strictly between Minimum and Maximum. Hours 0 to 13
			' allow 1 to 12; minutes and seconds -1 to 60 allow 0 to 59.
			If iTextIndex = 0 Then
				vsbChangeTime.Minimum = 0
				vsbChangeTime.Maximum = 13
				vsbChangeTime.Value = Val(_txtTime_0.Text)
			End If
			If iTextIndex = 1 Then
				vsbChangeTime.Minimum = - 1
				vsbChangeTime.Maximum = 60
				vsbChangeTime.Value = Val(_txtTime_1.Text)
			End If
			If iTextIndex = 2 Then
				vsbChangeTime.Minimum = - 1
				vsbChangeTime.Maximum = 60
				vsbChangeTime.Value = Val(_txtTime_2.Text)
			End If
			' The AM/PM box gets a two-position range; its Change branch only toggles the text and
			' never uses the value.
			If iTextIndex = 3 Then
				vsbChangeTime.Minimum = 1
				vsbChangeTime.Maximum = 2
			End If
			' Indexes 0 to 3 configure vsbChangeTime and 4 to 7 configure vsbDaily, so only one
			' bar is adjusted for each entry.
			PrevScrolBarValue = vsbDaily.Value
			If iTextIndex = 4 Then
				vsbDaily.Minimum = 0
				vsbDaily.Maximum = 13
				vsbDaily.Value = Val(_txtTime_4.Text)
			End If
			If iTextIndex = 5 Then
				vsbDaily.Minimum = - 1
				vsbDaily.Maximum = 60
				vsbDaily.Value = Val(_txtTime_5.Text)
			End If
			If iTextIndex = 6 Then
				vsbDaily.Minimum = - 1
				vsbDaily.Maximum = 60
				vsbDaily.Value = Val(_txtTime_6.Text)
			End If
			If iTextIndex = 7 Then
				vsbDaily.Minimum = 1
				vsbDaily.Maximum = 2
			End If
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "txtTime_Enter"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub vsbChangeTime_Change(ByVal newScrollValue As Integer)
		Try
			Dim temp_ptr As Short
			' Stopping the clock keeps the next tick from overwriting the value the user is
			' setting.
			tmrTime.Enabled = False
			'-- IF Value CHANGED, UPDATE ASSOCIATED TEXT BOX
			If iTextIndex = 3 Then
				If _txtTime_3.Text = "PM" Then
					_txtTime_3.Text = "AM"
				Else
					_txtTime_3.Text = "PM"
				End If
				Exit Sub
			End If
			' A vertical bar's value falls when its upper arrow is pressed, so a value below the
			' one recorded on entry adds 1 and any other subtracts 1. Example: with "09" in the
			' hours box and the bar moved up, temp_ptr becomes 10, which is inside 0 to 13, so
			' "10" is written.
			If iChangePrevVal > newScrollValue Then
				temp_ptr = CShort(Val(Trim(GetTextOfTextBox())) + 1)
			Else
				temp_ptr = CShort(Val(Trim(GetTextOfTextBox())) - 1)
			End If
			' At a limit the step is dropped: "12" moved up gives 13, which is not below Maximum
			' 13, so the box keeps "12".
			If temp_ptr > vsbChangeTime.Minimum And temp_ptr < vsbChangeTime.Maximum Then
				SetTextOfTextBox(Format(temp_ptr, "00"))
			End If
			'--------------------------------------------------------------
			SetTextFocus()
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbChangeTime_Change"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub vsbChangeTime_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' An iTextIndex of 4 or above means a daily box was last entered, so focus goes to the
			' once-at hour box instead.
			If iTextIndex < 4 Then
				SetTextFocus()
			Else
				_txtTime_0.Focus()
			End If
			' Recorded after focus moves, so vsbChangeTime_Change has a baseline for the step
			' direction.
			iChangePrevVal = vsbChangeTime.Value
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbChangeTime_Enter"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Scrolling only returns focus to the selected text box; value changes are applied in
	''' vsbChangeTime_Change.
	''' </summary>
	Private Sub vsbChangeTime_Scroll_Renamed(ByVal newScrollValue As Integer)
		Try
			'START ADDED CODE TO FIX PROBLEM w/LOSS OF TEXTBOX SELECTION WHEN CHANGING VALUES IN IT's SCROLL BAR
			SetTextFocus()
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbChangeTime_Scroll_Renamed"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Function GetTime() As String
		Try
			' Produces hours:minutes:seconds, then "?" and AM or PM, for example "09:30:00?PM".
			' AddTask uses the same "?" separator between record fields. On an exception the
			' function returns Nothing.
			GetTime = _txtTime_0.Text & ":" & _txtTime_1.Text & ":" & _txtTime_2.Text & "?" & _txtTime_3.Text
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "GetTime"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Function
	Private Function GetDailyTime() As String
		Try
			' Same layout as GetTime, built from the daily boxes 4 to 7.
			GetDailyTime = _txtTime_4.Text & ":" & _txtTime_5.Text & ":" & _txtTime_6.Text & "?" & _txtTime_7.Text
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "GetDailyTime"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Function
	Private Sub vsbDaily_Change(ByVal newScrollValue As Integer)
		Try
			Dim temp_ptr As Short
			' Same handling as vsbChangeTime_Change, but for the daily boxes. The comparison is
			' written the other way round yet gives the same direction: a value below
			' iDailyPrevVal adds 1.
			tmrDaily.Enabled = False
			'-- IF Value CHANGED, UPDATE ASSOCIATED TEXT BOX
			If iTextIndex = 7 Then
				If _txtTime_7.Text = "PM" Then
					_txtTime_7.Text = "AM"
				Else
					_txtTime_7.Text = "PM"
				End If
				Exit Sub
			End If
			If newScrollValue < iDailyPrevVal Then
				temp_ptr = CShort(Val(Trim(GetTextOfTextBox())) + 1)
			Else
				temp_ptr = CShort(Val(Trim(GetTextOfTextBox())) - 1)
			End If
			If temp_ptr > vsbDaily.Minimum And temp_ptr < vsbDaily.Maximum Then
				SetTextOfTextBox(Format(temp_ptr, "00"))
			End If
			' If the last entered box was a once-at box, focus goes to the daily hour box instead
			' of back to it.
			If iTextIndex < 4 Then
				_txtTime_4.Focus()
			Else
				SetTextFocus()
			End If
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbDaily_Change"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	Private Sub vsbDaily_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' Mirrors vsbChangeTime_Enter: a once-at index sends focus to the daily hour box, and
			' the current value is then recorded as the direction baseline.
			If iTextIndex < 4 Then
				_txtTime_4.Focus()
			Else
				SetTextFocus()
			End If
			iDailyPrevVal = vsbDaily.Value
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbDaily_Enter"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Scrolling only returns focus to the selected daily box; value changes are applied in
	''' vsbDaily_Change.
	''' </summary>
	Private Sub vsbDaily_Scroll_Renamed(ByVal newScrollValue As Integer)
		Try
			'START ADDED CODE TO FIX PROBLEM w/LOSS OF TEXTBOX SELECTION WHEN CHANGING VALUES IN IT's SCROLL BAR
			SetTextFocus()
		Catch exc As Exception
            ' Display Error Message
            Dim SendErrObj As New frmSendError
            With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "vsbDaily_Scroll_Renamed"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
            SendErrObj.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Appends one task to the task file by rewriting the whole file. The first line holds the task
	''' count. Each later line holds one record, numbered from 1. The second argument to CryptString
	''' is False when reading a line and True when writing one. Returns True once the task is written.
	''' </summary>
	Private Function AddTask() As Boolean
		Dim oTaskFile As New cAsyncFile
		Try
			Dim bOpened As Boolean
			Dim sTempRec As String
			Dim iUpperBound As Short
			Dim i As Short
			Dim fileline() As String
			Dim Inputstr As String
			Dim ff As Integer
			' GatherInput(0) builds the record. Nothing aborts the add, and the function then
			' returns its default False, so cmdOK_Click keeps the dialog open.
			sTempRec = GatherInput(0)
			If sTempRec Is Nothing Then Exit Function
			' Each new record ends with the NOTINVOKED state, so a task starts as not yet run.
			sTempRec = sTempRec & "?" & Trim(Str(modScheduler.SchedulerStates.NOTINVOKED))
			CheckSchedulerFileForChange()
			ff = FreeFile()
			bOpened = False
			' Retries on IOException until the file opens, so a file held open elsewhere blocks
			' this call until it is released; other exceptions go to the outer handler.
			Do While bOpened = False
				Try 
					ff = FreeFile()
					oTaskFile.Open(g_sTaskFileName, System.IO.FileMode.Open)
					bOpened = True
				Catch ioexc As System.IO.IOException
					bOpened = False
				End Try
			Loop 
			Inputstr = CryptString(oTaskFile.ReadLine(), False)
			' Val gives 0 for a missing or non-numeric count, so no records are read and the new
			' task becomes record 1.
			iUpperBound = Val(Inputstr)
			If iUpperBound > 0 Then
				ReDim fileline(iUpperBound + 2)
				i = 1
				' Records are read until end of file into slots from 1 upward, so slot i holds the
				' i-th record and slot 0 stays empty.
				Do Until oTaskFile.EOF
					Inputstr = CryptString(oTaskFile.ReadLine(), False)
					fileline(i) = Inputstr
					i = i + 1
				Loop 
			End If
			oTaskFile.Close()
			ff = FreeFile()
			bOpened = False
			Do While bOpened = False
				Try 
					ff = FreeFile()
					' FileMode.Create truncates the file, which is why every existing record was
					' read into memory first.
					oTaskFile.Open(g_sTaskFileName, System.IO.FileMode.Create)
					bOpened = True
				Catch ioexc As System.IO.IOException
					bOpened = False
				End Try
			Loop 
			' Example: a file that counts 3 tasks is rewritten as count 4, then the three old
			' lines re-encrypted, then "4?" followed by the new record and its state.
			oTaskFile.PrintLine(CryptString(Trim(Str(iUpperBound + 1)), True))
			For i = 1 To iUpperBound
				oTaskFile.PrintLine(CryptString((fileline(i)), True))
			Next 
			' The new record is prefixed with its number, one past the old count.
			oTaskFile.PrintLine(CryptString(Trim(Str(iUpperBound + 1)) & "?" & (sTempRec), True))
			oTaskFile.Close()
			Return True
		Catch exc As Exception
			' Display Error Message
            oTaskFile.Close()
			' The file was closed just above. The error is shown and not rethrown, and the
			' function returns False, so the dialog stays open.
			Dim SendErrObj As New frmSendError
			With SendErrObj
                .FormNameForBug = "frmSchduler"
                .SubroutineNameForBug = "addTask"
                .ErrDescriptionForBug = exc.Message
                .Errn = -1
                .ErrStacktrace = exc.StackTrace
                .Errp = exc.Source
            End With
			SendErrObj.ShowDialog()
		End Try
	End Function
End Class
End Namespace
