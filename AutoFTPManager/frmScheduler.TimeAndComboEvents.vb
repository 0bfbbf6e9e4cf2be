' Part of the scheduler form that handles its time and frequency spinners, the eight time boxes,
' the operation and profile combos, startup defaults and a conflict-warning flag kept in the
' registry. Arrow keys and scroll-bar clicks on the time fields go to the matching _Change
' handlers, while frequency clicks change txtCustom directly within the scroll bar's range. The
' shared index iTextIndex decides which of _txtTime_0 to _txtTime_7 the focus, get and set helpers
' work on. Every UI handler catches its own exceptions and shows a modal frmSendError report
' instead of letting the exception propagate.
Option Strict Off
Option Explicit On
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect
Namespace AutoFTPManager
Partial Friend Class frmScheduler
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to the frequency scroll bar's value whenever that control gains focus.
	''' </summary>
	Dim iFreqPrevVal As Integer
	
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmbOperation As System.Windows.Forms.ComboBox
	Public WithEvents chkEnabled As System.Windows.Forms.CheckBox
	Public WithEvents cmbProfiles As System.Windows.Forms.ComboBox
	Public WithEvents lblProfile As System.Windows.Forms.Label
	Public WithEvents cmbBackupLabels As System.Windows.Forms.ComboBox
	Friend WithEvents lblbackupNotPresent As System.Windows.Forms.Label
	
	''' <summary>
	''' Only single-step arrow clicks reach vsbChangeTime_Change, with the scroll bar's NewValue;
	''' thumb drags and page clicks are ignored.
	''' </summary>
	Private Sub vsbChangeTime_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
		Try
			Select Case eventArgs.Type
				Case System.Windows.Forms.ScrollEventType.SmallIncrement
					vsbChangeTime_Change(eventArgs.NewValue)
				Case System.Windows.Forms.ScrollEventType.SmallDecrement
					vsbChangeTime_Change(eventArgs.NewValue)
			End Select
		Catch ex As Exception
			' Reports the failure with the form name, handler name, message, stack trace and
			' source, and -1 as the code; the handler then returns normally.
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "vsbChangeTime_Scroll"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Same filtering as vsbChangeTime_Scroll, but forwarding to vsbDaily_Change.
	''' </summary>
	Private Sub vsbDaily_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
		Try
			Select Case eventArgs.Type
				Case System.Windows.Forms.ScrollEventType.SmallIncrement
					vsbDaily_Change(eventArgs.NewValue)
				Case System.Windows.Forms.ScrollEventType.SmallDecrement
					vsbDaily_Change(eventArgs.NewValue)
			End Select
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "vsbDaily_Scroll"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Works on the number in txtCustom, not on the scroll bar's Value. SmallIncrement (the lower
	''' arrow of a vertical bar) lowers the number and SmallDecrement raises it.
	''' </summary>
	Private Sub vsbFrequency_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
		Try
			Select Case eventArgs.Type
				Case System.Windows.Forms.ScrollEventType.SmallIncrement
					' Lowering is allowed only while the result stays at or above Minimum. With
					' Minimum 2 and SmallChange 1, text "3" becomes "2", and then 2-1=1 is not
					' greater than 1, so it stays at "2".
					If Val(txtCustom.Text) - vsbFrequency.SmallChange > vsbFrequency.Minimum - 1 Then
						txtCustom.Text = CStr(CDbl(txtCustom.Text) - vsbFrequency.SmallChange)
					End If
				Case System.Windows.Forms.ScrollEventType.SmallDecrement
					' Raising is allowed only while the result stays at or below Maximum. With
					' Maximum 59, text "59" gives 60 < 60, which is false, so the value is left
					' unchanged.
					If Val(txtCustom.Text) + vsbFrequency.SmallChange < vsbFrequency.Maximum + 1 Then
						txtCustom.Text = CStr(CDbl(txtCustom.Text) + vsbFrequency.SmallChange)
					End If
			End Select
			' Returns focus to the text box after the click so the user can keep typing.
			txtCustom.Select()
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "vsbFrequency_Scroll"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' iTextIndex 0 to 7 selects _txtTime_0 to _txtTime_7; any other value leaves focus where it
	''' is.
	''' </summary>
	Private Sub SetTextFocus()
		Try
			If iTextIndex = 0 Then
				_txtTime_0.Focus()
			ElseIf iTextIndex = 1 Then 
				_txtTime_1.Focus()
			ElseIf iTextIndex = 2 Then 
				_txtTime_2.Focus()
			ElseIf iTextIndex = 3 Then 
				_txtTime_3.Focus()
			ElseIf iTextIndex = 4 Then 
				_txtTime_4.Focus()
			ElseIf iTextIndex = 5 Then 
				_txtTime_5.Focus()
			ElseIf iTextIndex = 6 Then 
				_txtTime_6.Focus()
			ElseIf iTextIndex = 7 Then 
				_txtTime_7.Focus()
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "SetTextFocus"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	''' <summary>
	''' Writes to the time box chosen by iTextIndex; an index outside 0 to 7 writes nothing.
	''' </summary>
	Private Sub SetTextOfTextBox(ByVal sText As String)
		Try
			If iTextIndex = 0 Then
				_txtTime_0.Text = sText
			ElseIf iTextIndex = 1 Then 
				_txtTime_1.Text = sText
			ElseIf iTextIndex = 2 Then 
				_txtTime_2.Text = sText
			ElseIf iTextIndex = 3 Then 
				_txtTime_3.Text = sText
			ElseIf iTextIndex = 4 Then 
				_txtTime_4.Text = sText
			ElseIf iTextIndex = 5 Then 
				_txtTime_5.Text = sText
			ElseIf iTextIndex = 6 Then 
				_txtTime_6.Text = sText
			ElseIf iTextIndex = 7 Then 
				_txtTime_7.Text = sText
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "SetTextOfTextBox"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Returns Nothing when iTextIndex is outside 0 to 7 or when an exception is caught, because
	''' the function's return value is never assigned in those paths.
	''' </summary>
	Private Function GetTextOfTextBox() As String
		Try
			If iTextIndex = 0 Then
				GetTextOfTextBox = _txtTime_0.Text
			ElseIf iTextIndex = 1 Then 
				GetTextOfTextBox = _txtTime_1.Text
			ElseIf iTextIndex = 2 Then 
				GetTextOfTextBox = _txtTime_2.Text
			ElseIf iTextIndex = 3 Then 
				GetTextOfTextBox = _txtTime_3.Text
			ElseIf iTextIndex = 4 Then 
				GetTextOfTextBox = _txtTime_4.Text
			ElseIf iTextIndex = 5 Then 
				GetTextOfTextBox = _txtTime_5.Text
			ElseIf iTextIndex = 6 Then 
				GetTextOfTextBox = _txtTime_6.Text
			ElseIf iTextIndex = 7 Then 
				GetTextOfTextBox = _txtTime_7.Text
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "GetTextOfTextBox"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Function
	
	''' <summary>
	''' Records the scroll bar's position at the moment it gains focus.
	''' </summary>
	Private Sub vsbFrequency_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			iFreqPrevVal = vsbFrequency.Value
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "vsbFrequency_Enter"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Any selection first resets the custom number to 2. Indexes 0, 1 and 2 set the range to 2–59,
	''' 2–23 and 2–30. Maximum is set before Minimum and Value is set to the new Maximum, so Value
	''' never falls outside the range.
	''' </summary>
	Private Sub cmbCustom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			txtCustom.Text = CStr(2)
			If cmbCustom.SelectedIndex = 0 Then
				vsbFrequency.Maximum = 59
				vsbFrequency.Minimum = 2
				vsbFrequency.Value = vsbFrequency.Maximum
			ElseIf cmbCustom.SelectedIndex = 1 Then 
				vsbFrequency.Maximum = 23
				vsbFrequency.Minimum = 2
				vsbFrequency.Value = vsbFrequency.Maximum
			ElseIf cmbCustom.SelectedIndex = 2 Then 
				vsbFrequency.Maximum = 30
				vsbFrequency.Minimum = 2
				vsbFrequency.Value = vsbFrequency.Maximum
			End If
			vsbFrequency.Refresh()
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "cmbCustom_SelectedIndexChanged"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Late-bound through Option Strict Off, so this works for any sender that has a BackColor
	''' property.
	''' </summary>
	Private Sub Combo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			sender.BackColor = System.Drawing.Color.White
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "Combo_MouseLeave"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Same late-bound reset to white as the mouse-leave handler, run when the list opens.
	''' </summary>
	Private Sub Combo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			sender.BackColor = System.Drawing.Color.White
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "Combo_DropDown"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Same late-bound reset to white, run on hover.
	''' </summary>
	Private Sub Combo_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			sender.BackColor = System.Drawing.Color.White
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "Combo_MouseHover"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Builds the current time as a 12-hour string and splits it into both sets of time boxes. It
	''' then fills the profile list and sets defaults for a new task. The title check at the end
	''' loads existing values for editing.
	''' </summary>
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		Try
			SetHelpString(Me, "ViewingScheduledTasks.htm")
			
			Dim sCurrentTime, sArr() As String
			Dim j As Short
			Dim arrProfiles() As String
			' Hour 12 keeps 12 with PM and hours 13–23 subtract 12, so 14:05:09 gives "2:5:9 PM".
			' Hour 0 is not adjusted and gives "0:…AM".
			If TimeOfDay.Hour > 11 Then
				If TimeOfDay.Hour = 12 Then
					sCurrentTime = TimeOfDay.Hour & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " PM"
				Else
					sCurrentTime = TimeOfDay.Hour - 12 & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " PM"
				End If
			Else
				sCurrentTime = TimeOfDay.Hour & ":" & TimeOfDay.Minute & ":" & TimeOfDay.Second & " AM"
			End If
			
			iDayIndex = 0
			' The loop starts at index 1, so element 0 of the returned array is never added.
			arrProfiles = GetProfileDescList()
			For j = 1 To UBound(arrProfiles)
				'this profile should not be the quickclient profile .. its reserved for logging purpose
				If Not isQuickConnectProfile(arrProfiles(j)) Then cmbProfiles.Items.Add(arrProfiles(j))
			Next j
			If Not m_bIsModify Then
				' "2:5:9 PM" splits into "2", "5" and "9 PM". Format pads these to "02" and "05".
				' The last part is split on the space into "09" and "PM".
				sArr = Split(sCurrentTime, ":")
				_txtTime_0.Text = Format(Val(sArr(0)), "00")
				_txtTime_4.Text = Format(Val(sArr(0)), "00")
				_txtTime_1.Text = Format(Val(sArr(1)), "00")
				_txtTime_5.Text = Format(Val(sArr(1)), "00")
				sArr = Split(sArr(2), " ")
				_txtTime_2.Text = Format(Val(sArr(0)), "00")
				_txtTime_6.Text = Format(Val(sArr(0)), "00")
				' Both second counters start from the padded seconds value.
				iSeconds = Val(_txtTime_2.Text)
				iSecs = Val(_txtTime_2.Text)
				_txtTime_3.Text = Trim(sArr(1))
				_txtTime_7.Text = Trim(sArr(1))
				cmbOperation.SelectedIndex = 0
				cmbWhen.SelectedIndex = 2
				cmbCustom.SelectedIndex = 0
				chkEnabled.CheckState = System.Windows.Forms.CheckState.Checked
				' If every profile was filtered out, the list is empty and this assignment throws;
				' the catch below then reports it.
				cmbProfiles.SelectedIndex = 0
			End If
			
			' Checked separately from m_bIsModify, so InitialiseControls depends only on the
			' window title.
			If Me.Text = "Modify Scheduled Task" Then
				InitialiseControls()
			End If
			
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "onLoad"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Index 1 swaps the profile combo for the backup combo; indexes 0 and 2 show profiles. OK is
	''' re-enabled on every change and disabled again only on the backup paths below.
	''' </summary>
	Private Sub cmbOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim objBackUpFile As New clsBackupFileHandling
			Dim alBackupList As ArrayList
			Dim nIndex As Integer
			lblbackupNotPresent.Visible = False
			Select Case cmbOperation.SelectedIndex
				Case 0
					lblProfile.Text = "Profile(s) to schedule"
				Case 1
					lblProfile.Text = "Select Backup to schedule"
				Case 2
					lblProfile.Text = "Profile(s) to schedule"
			End Select
			cmdOK.Enabled = True
			If cmbOperation.SelectedIndex = 1 Then
				cmbProfiles.Visible = False
				cmbBackupLabels.Visible = True
				' The backup list is read only when the combo is empty. After the first visit it
				' holds either backups or the placeholder, so it is not reloaded.
				If cmbBackupLabels.Items.Count = 0 Then
					alBackupList = objBackUpFile.getBackupList
					objBackUpFile.closeBackupFile()
					For nIndex = 0 To alBackupList.Count - 1
						cmbBackupLabels.Items.Add(alBackupList(nIndex))
					Next 
					If cmbBackupLabels.Items.Count > 0 Then
						cmbBackupLabels.SelectedIndex = 0
						' The width is estimated as the font's point size times the selected
						' text's length. For example, 8.25 points × 20 characters gives 165.
						cmbBackupLabels.DropDownWidth = CInt(cmbBackupLabels.Font.SizeInPoints * cmbBackupLabels.Text.Length)
					Else
						cmdOK.Enabled = False
					End If
				End If
				' On later switches the placeholder is selected, and OK stays disabled.
				If cmbBackupLabels.Text = "No Backup present" Then
					cmdOK.Enabled = False
				End If
				
				' When there are no backups, the placeholder becomes the only item and is
				' selected. OK was already disabled above on this first pass.
				If cmbBackupLabels.Items.Count = 0 Then
					cmbBackupLabels.Items.Add("No Backup present")
					cmbBackupLabels.SelectedIndex = cmbBackupLabels.Items.Count - 1
				Else
					lblbackupNotPresent.Visible = False
				End If
			Else
				cmbProfiles.Visible = True
				cmbBackupLabels.Visible = False
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "cmbOperation_SelectedIndexChanged"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Up sends SmallDecrement with Value-1 and Down sends SmallIncrement with Value+1, matching a
	''' vertical scroll bar's arrows. The focus handler runs first, as it would for a real click.
	''' NewValue is not clamped to the bar's range here.
	''' </summary>
	Private Sub DailyTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Try
			If e.KeyCode = System.Windows.Forms.Keys.Up Then
				vsbDaily_Enter(vsbDaily, New System.EventArgs)
				vsbDaily_Scroll(vsbDaily, New System.Windows.Forms.ScrollEventArgs(System.Windows.Forms.ScrollEventType.SmallDecrement, vsbDaily.Value - 1))
			ElseIf e.KeyCode = System.Windows.Forms.Keys.Down Then 
				vsbDaily_Enter(vsbDaily, New System.EventArgs)
				vsbDaily_Scroll(vsbDaily, New System.Windows.Forms.ScrollEventArgs(System.Windows.Forms.ScrollEventType.SmallIncrement, vsbDaily.Value + 1))
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "DailyTime_KeyDown"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Same Up/Down mapping as DailyTime_KeyDown, applied to vsbChangeTime.
	''' </summary>
	Private Sub OnceTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Try
			If e.KeyCode = System.Windows.Forms.Keys.Up Then
				vsbChangeTime_Enter(vsbChangeTime, New System.EventArgs)
				vsbChangeTime_Scroll(vsbChangeTime, New System.Windows.Forms.ScrollEventArgs(System.Windows.Forms.ScrollEventType.SmallDecrement, vsbChangeTime.Value - 1))
			ElseIf e.KeyCode = System.Windows.Forms.Keys.Down Then 
				vsbChangeTime_Enter(vsbChangeTime, New System.EventArgs)
				vsbChangeTime_Scroll(vsbChangeTime, New System.Windows.Forms.ScrollEventArgs(System.Windows.Forms.ScrollEventType.SmallIncrement, vsbChangeTime.Value + 1))
			End If
		Catch ex As Exception
			Dim frmBug As New frmSendError
			With frmBug
				.FormNameForBug = "frmSchduler"
				.SubroutineNameForBug = "OnceTime_KeyDown"
				.ErrDescriptionForBug = ex.Message
				.Errn = -1
				.ErrStacktrace = ex.StackTrace
				.Errp = ex.Source
			End With
			frmBug.ShowDialog()
		End Try
	End Sub
	
	''' <summary>
	''' Reads the flag from HKEY_CURRENT_USER. When the value is absent, it is written as True and
	''' True is returned. Any exception returns False, including a missing key, because OpenSubKey
	''' then returns Nothing.
	''' </summary>
	Private Function getConflictWarningState() As Boolean
		
		Try
			Dim regKeyAppRoot As Microsoft.Win32.RegistryKey
			Dim bFlagStatus As Boolean
			
			'open Registry
			regKeyAppRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, False)
			' This parses as (GetValue(...) Is Nothing) = False, meaning the value exists.
			If regKeyAppRoot.GetValue(m_sConflictWarning) Is Nothing = False Then
				bFlagStatus = CBool(regKeyAppRoot.GetValue(m_sConflictWarning))
				regKeyAppRoot.Close()
				getConflictWarningState = bFlagStatus
			Else
				' The read-only handle is closed before setConflictWarningFlag opens the same key
				' again for writing.
				regKeyAppRoot.Close()
				setConflictWarningFlag(True)
				getConflictWarningState = True
			End If
			
		Catch ex As Exception
			getConflictWarningState = False
		End Try
		
	End Function
	
	
	''' <summary>
	''' A Boolean passed to RegistryKey.SetValue is stored as the string "True" or "False", which
	''' CBool reads back. Errors are silently ignored, and the function returns Nothing.
	''' </summary>
	Private Function setConflictWarningFlag(ByVal bFlag As Boolean)
		
		Try
			
			Dim regKeyAppRoot As Microsoft.Win32.RegistryKey
			'open Registry
			regKeyAppRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
			regKeyAppRoot.SetValue(m_sConflictWarning, bFlag)
			regKeyAppRoot.Close()
			
		Catch ex As Exception
			
		End Try
	End Function
End Class
End Namespace
