' Maps each AFM_Messages member to a text, a button set and an icon, and shows that entry as a
' modal dialog. The shared constructor fills one dictionary by calling Add once for each entry
' before any shared member is used, and after that the table is only read. ShowMsg and
' ShowMsgWithOneString forward to ShowMsgWithTwoStrings. That method looks the entry up through
' GetMessage, fills the %1 and %2 placeholders, trims the result and passes it to
' frmAutoSizeMessage, owned by the given window. GetString uses the same lookup but returns the
' stored text with its placeholders untouched. A member with no entry gets a generated text
' instead of an exception.
Namespace AFM_Message
''' <summary>
''' Shows the messages of AFM_Messages in frmAutoSizeMessage and returns the button that the user
''' pressed. In a text, "%1" and "%2" stand for the first and second string that the caller
''' passes; ShowMsg leaves them empty. Callers that pass vbCrLf use it as a line break.
''' </summary>
Public Class cAFM_Msg_Manager
    ''' <summary>
    ''' One table entry: the text with its placeholders, plus the button set and icon that are
    ''' passed to the form unchanged. Because this is a Structure, it is a value type, so GetMessage
    ''' hands out a copy and nothing a caller does to it reaches the dictionary.
    ''' </summary>
    Private Structure udtMessage
        ''' <summary>
        ''' Fields declared with Dim in a Structure are Public. Every path shown sets this field to
        ''' a non-empty string, which ShowMsgWithTwoStrings relies on, since calling Replace on
        ''' Nothing would throw.
        ''' </summary>
        Dim m_sText As String
        Dim m_eButtons As MessageBoxButtons
        Dim m_eIcon As MessageBoxIcon
    End Structure

    ''' <summary>
    ''' Keyed by the message member. It is filled only by Add during the shared constructor and is
    ''' read afterwards by GetMessage. Being Shared, one table serves every caller in the process.
    ''' </summary>
    Private Shared m_oMessages As New System.Collections.Generic.Dictionary(Of AFM_Messages, udtMessage)

    ''' <summary>
    ''' Works the same as ShowMsgWithTwoStrings with both placeholders emptied, so an entry whose
    ''' text ends in a line break followed by %1 is shown ending at its colon once Trim has run.
    ''' </summary>
    Public Shared Function ShowMsg(ByVal MsgID As AFM_Messages, ByVal oWin32Window As System.Windows.Forms.IWin32Window) As DialogResult
        Return ShowMsgWithTwoStrings(MsgID, "", "", oWin32Window)
    End Function

    ''' <summary>
    ''' Only %2 is emptied here. Passing Nothing as FirstString also removes %1, because
    ''' String.Replace treats a Nothing replacement as an empty string.
    ''' </summary>
    Public Shared Function ShowMsgWithOneString(ByVal MsgID As AFM_Messages, ByVal FirstString As String, ByVal oWin32Window As System.Windows.Forms.IWin32Window) As DialogResult
        Return ShowMsgWithTwoStrings(MsgID, FirstString, "", oWin32Window)
    End Function

    ''' <summary>
    ''' Returns whatever DialogResult the form's ShowDialog yields, after the form has been
    ''' disposed. It works for any member, including one with no entry, because GetMessage does not
    ''' fail on a missing key.
    ''' </summary>
    Public Shared Function ShowMsgWithTwoStrings(ByVal MsgID As AFM_Messages, ByVal FirstString As String, ByVal SecondString As String, ByVal oWin32Window As System.Windows.Forms.IWin32Window) As DialogResult
        Dim oMessage As udtMessage = GetMessage(MsgID)
        ' %1 is replaced before %2, so a "%2" that appears inside FirstString is itself replaced
        ' by SecondString. Trim strips white space, CR and LF included, only at the two ends. For
        ' example, with "The connection test failed:" & vbCrLf & "%1" and an empty first string,
        ' the trailing CR LF is removed and the text ends at the colon. A placeholder in
        ' mid-sentence that becomes empty leaves the spaces around it in place.
        Dim sText As String = oMessage.m_sText.Replace("%1", FirstString).Replace("%2", SecondString).Trim()
        ' The button set and icon go to the form exactly as stored. The text passed is the filled
        ' and trimmed one, not the table text.
        Dim frm As New AutoFTPManager.frmAutoSizeMessage(sText, oMessage.m_eButtons, oMessage.m_eIcon)
        ' Assigning to the function name sets the return value without leaving the function, so
        ' the Dispose below still runs. ShowDialog blocks until the form closes, and the dialog is
        ' owned by the window passed in.
        ShowMsgWithTwoStrings = frm.ShowDialog(oWin32Window)
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' after its result has been read.
        frm.Dispose()
    End Function

    ''' <summary>
    ''' The text as it stands in the table, for callers that write it into a log.
    ''' </summary>
    Public Shared Function GetString(ByVal MsgID As AFM_Messages) As String
        ' Placeholders are not filled, so a logged text can still contain %1 and %2. A member
        ' without an entry yields "Message " followed by its number, the same text GetMessage
        ' builds.
        Return GetMessage(MsgID).m_sText
    End Function

    ''' <summary>
    ''' A number that no member holds shows its number with an OK button.
    ''' </summary>
    Private Shared Function GetMessage(ByVal MsgID As AFM_Messages) As udtMessage
        ' Starts at the structure's default so that TryGetValue has a variable to write into. On a
        ' miss, TryGetValue leaves it at the default with all fields empty, and the lines below
        ' fill it in.
        Dim oMessage As udtMessage = Nothing
        If Not m_oMessages.TryGetValue(MsgID, oMessage) Then
            ' For a member whose numeric value were 42, the text becomes "Message 42", shown with
            ' an Information icon. The generated entry is not stored, so it is rebuilt on every
            ' lookup of that member.
            oMessage.m_sText = "Message " & CInt(MsgID).ToString()
            oMessage.m_eButtons = MessageBoxButtons.OK
            oMessage.m_eIcon = MessageBoxIcon.Information
        End If
        ' On a hit, this is a copy of the stored structure, not a reference into the dictionary.
        Return oMessage
    End Function

    ''' <summary>
    ''' Dictionary.Add throws if the key is already present, so each member may be added only once.
    ''' Since this runs inside the shared constructor, such a throw makes type initialization fail,
    ''' and every shared member of the class becomes unusable. Two members that share one underlying
    ''' value count as the same key.
    ''' </summary>
    Private Shared Sub Add(ByVal MsgID As AFM_Messages, ByVal sText As String, ByVal eButtons As MessageBoxButtons, ByVal eIcon As MessageBoxIcon)
        ' All three fields are assigned before the value is stored, so no entry reaches the table
        ' with a field left at its default.
        Dim oMessage As udtMessage
        oMessage.m_sText = sText
        oMessage.m_eButtons = eButtons
        oMessage.m_eIcon = eIcon
        m_oMessages.Add(MsgID, oMessage)
    End Sub

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so the table is complete before
    ''' ShowMsg, GetString or GetMessage reads it. The order of the Add calls has no effect on
    ''' lookup; it only groups the entries by area.
    ''' </summary>
    Shared Sub New()
        ' Profiles: new profile wizard and profile properties
        Add(AFM_Messages.AlertEnterProfileDesc, "Please enter a valid profile name: up to 259 characters," & vbCrLf & "without any of the characters / \ : * ? "" < > | #.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AlertProfileExists, "A profile with this name already exists. Please enter another name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AlertEnterHostName, "Please enter a valid FTP server name or IP address.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AlertEnterUsername, "Please enter the user name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AlertEnterPassword, "Please enter the password.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' A YesNo entry: the buttons and Question icon are passed to the form, and whatever
        ' DialogResult the form sets is what ShowMsg returns to the caller.
        Add(AFM_Messages.AlertSetPortDefault, "No server port is given." & vbCrLf & "Do you want to use the default FTP port 21?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AlertEnterFolderPath, "Please enter a valid local folder.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.EnterRemoteFolderPath, "Please enter a valid remote folder. It must start with ""/"".", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.IndHostName, "Please enter the FTP server name before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.IndUserName, "Please enter the user name before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.IndPassword, "Please enter the password before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.IndServerPort, "Please enter the server port before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_Profile_FTPServer_Required, "Please enter the FTP server name before testing the connection.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_Profile_Username_Required, "Please enter the user name before testing the connection.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_Profile_Password_Required, "Please enter the password before testing the connection.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_Profile_PortEmpty_DoYou, "No server port is given." & vbCrLf & "Do you want to test the connection on the default FTP port 21?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' %1 follows a line break, so the caller's error text appears on its own line. Shown
        ' through ShowMsg, the empty %1 and the CR LF before it are trimmed away.
        Add(AFM_Messages.AFM_Warning_Connectionerror, "The connection test failed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' Three lines joined with vbCrLf. This entry pairs YesNo with the Warning icon rather than
        ' the Question icon used by the other YesNo entries in this block.
        Add(AFM_Messages.iMsgDelete_Profile_War, "You have changed the server, user name, folders or name of this profile." & vbCrLf & "Its scheduled tasks will be deleted." & vbCrLf & "Do you want to continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgRunning_Task_Delete_Profile_War, "A scheduled task of this profile is running." & vbCrLf & "The changes cannot be saved until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' From here to MsgNote_PortNumber, the entries repeat the texts, buttons and icons of the
        ' entries above under other member names. They are separate keys and must be edited
        ' separately.
        Add(AFM_Messages.iMsgProfileDesc, "Please enter a valid profile name: up to 259 characters," & vbCrLf & "without any of the characters / \ : * ? "" < > | #.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgDupProd, "A profile with this name already exists. Please enter another name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgHostName, "Please enter a valid FTP server name or IP address.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgUserName, "Please enter the user name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgPassword, "Please enter the password.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgServerPort, "No server port is given." & vbCrLf & "Do you want to use the default FTP port 21?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.iMsgLocalFolder, "Please enter a valid local folder.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.iMsgRemoteOrder, "Please enter a valid remote folder. It must start with ""/"".", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.MsgNote_HostNameForBrowse, "Please enter the FTP server name before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.MsgNote_UsernameForBrowse, "Please enter the user name before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.MsgNote_PasswordForBrowse, "Please enter the password before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.MsgNote_PortNumber, "Please enter the server port before browsing the remote folders.", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' Quick connect
        Add(AFM_Messages.QC_EMPTY_HOSTNAME, "Please enter a valid FTP server name or IP address.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.QC_EMPTY_USERID, "Please enter the user name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.QC_EMPTY_PASSWORD, "Please enter the password.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.QC_EMPTY_PORT, "No port is given." & vbCrLf & "Do you want to use the default FTP port 21?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Main window: profiles, tabs and operations
        Add(AFM_Messages.AFM_NOPROFILESELECTION, "Please select a profile first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Shows the same text as AFM_NOPROFILESELECTION. The member name alone does not decide
        ' what is shown; only the Add call for that member does.
        Add(AFM_Messages.PROFILE_BROWSING_LOG, "Please select a profile first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IDS_NO_PROFILE, "Please select a profile, not a group.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AFM_CONVERTQUICKCONNECT, "Please select a profile, not a group.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AP_NOT_TO_DEL_PROFILE_NODE, "The groups cannot be deleted. Please select a profile.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.CANT_SHOW_ERR_LOG_FOR_NULL_PROF, "Please select a profile to see or delete its error log.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' %1 sits inside the sentence, so the caller supplies a word. Shown through ShowMsg, an
        ' empty %1 leaves two spaces between "an" and "profile", because Trim works only at the
        ' ends.
        Add(AFM_Messages.PROFILE_SELECT_AUTO_TRANSFER, "Please select an %1 profile first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' %1 joins two sentences with nothing around it, so the caller's first string is the only
        ' separator. Through ShowMsg the result reads "yet.Do you want to create one now?" with no
        ' space.
        Add(AFM_Messages.PROFILE_CREATE_AUTO_TRANSFER_PROMPT, "There is no automated transfer profile yet.%1Do you want to create one now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AFM_NOPROFILE, "There is no automated transfer profile yet.%1Do you want to create one now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.CREATE_PROFILE_BEFORE_SCHEDULING, "A task needs an automated transfer profile, and there is none yet.%1Do you want to create one now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.FM_PROFILE_CREATE_AUTO_TRANSFER_PROMPT, "There is no automated transfer profile to open in the File Manager.%1Do you want to create one now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.SELECT_LIST_PROFILE_FOR_FILE_MANAGER, "Please select the profile to open in the File Manager.%1Do you want to create a new automated transfer profile instead?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.PROFILE_CREATE_QUICK_CONNECT_PROMPT, "There is no quick connect profile yet.%1Do you want to open a quick connection now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.QCK_SELECT_LIST_PROFILE_FOR_FILE_MANAGER, "Please select the quick connect profile to open in the File Manager.%1Do you want to open a new quick connection instead?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AFM_LIMITEDPROFILELOGO, "Please select one of the automated transfer profiles.%1Do you want to create a new profile instead?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' With "5" as the first string, the first line reads "You have reached the limit of 5
        ' profiles." The number arrives as a string and is not formatted here.
        Add(AFM_Messages.AFM_DEMOVERSIONMAXPROFILELIMIT, "You have reached the limit of %1 profiles." & vbCrLf & "Please delete a profile before you create a new one.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' These four members share one text, and %1 is the caller's limit, inserted as given. Each
        ' member still has its own key, so editing one text leaves the other three unchanged.
        Add(AFM_Messages.FILE_LIMIT_REACHED, "No more than %1 backups, synchronizations and cleanups can run at the same time." & vbCrLf & "Please wait until one of them has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.UNREG_MAX_LIMIT_EXTEND, "No more than %1 backups, synchronizations and cleanups can run at the same time." & vbCrLf & "Please wait until one of them has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.msgWarnLimitExceeded, "No more than %1 backups, synchronizations and cleanups can run at the same time." & vbCrLf & "Please wait until one of them has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AFM_DEMOVERSIONSCHEDULING, "No more than %1 backups, synchronizations and cleanups can run at the same time." & vbCrLf & "Please wait until one of them has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' %1 is the profile name, placed mid-sentence. The entry is informational and offers only
        ' an OK button.
        Add(AFM_Messages.ANOTHER_SYNCH_IS_RUNNING, "The profile %1 is already being synchronized or is busy with another operation.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AFMPROFILEIGNORED, "The profile %1 is busy with another operation." & vbCrLf & "The preview was not started.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.msgQueuedChangeTabs, "The profile %1 is busy with another operation." & vbCrLf & "The transfer was not started.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.FM_CANNOT_BE_STARTED, "This profile is busy with another operation." & vbCrLf & "Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.SYNCH_CURRENTLY_ACTIVE, "A transfer is running on this profile." & vbCrLf & "Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IDS_ACTION_DISABLED_AS_CONFLICT, "This profile is busy with a transfer or a scheduled task." & vbCrLf & "Its properties cannot be changed now.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AP_CANT_DEL_PROF_ACT_BY_USER, "An operation that you started is running on this profile." & vbCrLf & "The profile cannot be deleted until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AP_PROF_OPEN_IN_TABCONTROL, "This profile is open or busy." & vbCrLf & "Please close its tab, or wait until its operation has finished," & vbCrLf & "before you delete it.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AP_CONFIRM_DELETE_PROFILE, "Do you want to delete the selected profile?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.PROFILE_OPERATION_IN_PROGRESS_PREVIEW, "This profile is open in the File Manager, which must be closed before the transfer starts." & vbCrLf & "Do you want to close the File Manager now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AFM_PROFILEISOPEN, "This profile is open in the File Manager, which must be closed before the preview starts." & vbCrLf & "Do you want to close the File Manager now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.msgClosePrevTab, "This profile is open in the File Manager, which must be closed before the transfer starts." & vbCrLf & "Do you want to close the File Manager now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.MI_FILE_MANAGER_ALIVE, "A File Manager is already open." & vbCrLf & "Do you want to close it?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.PROFILE_IN_SYNCH_MODE_CLOSE, "This profile is open in an automated transfer tab, which must be closed first." & vbCrLf & "Do you want to close it now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.PROFILE_IN_FILEMANAGER_MODE_CLOSE, "This profile is open in the File Manager, which must be closed first." & vbCrLf & "Do you want to close it now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ASK_FILE_MANAGER_PROPERTIES_MODIFIED, "The properties of %1 have been saved." & vbCrLf & "Do you want to open the profile in the File Manager now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' These four entries share one pattern: %1 names the profile, and the second line asks
        ' whether to save. They differ only in which log is meant and why it is lost.
        Add(AFM_Messages.PREVIEW_IS_GOING_ON_STILL_CLOSE_THIS_FM, "The preview log of %1 will be lost when the tab closes." & vbCrLf & "Do you want to save the log first?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.PROFILE_BROWSING_LOG_SAVE, "The transfer log of %1 will be lost when the tab closes." & vbCrLf & "Do you want to save the log first?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AP_CONFIRM_DELETE_OPEN_SYNCH_LOG, "The transfer log of %1 will be cleared for the new transfer." & vbCrLf & "Do you want to save the log first?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.msgClearQueuedSynchronization, "The transfer log of %1 will be cleared." & vbCrLf & "Do you want to save the log first?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.INT_CLEANUP_IS_RUNNING, "A cleanup is still running." & vbCrLf & "Do you want to close the program anyway?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.MI_EXPLICIT_PROFILE, "Please select the profile to clean up.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MI_ALREADY_ACTIVATED, "An operation is already running on this profile.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MI_ALREADY_SELECTED, "The profile %1 is busy with a transfer or a scheduled task." & vbCrLf & "The cleanup cannot start now.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MI_CLEANUP_STARTED, "A cleanup is already running. Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IDS_ERR_INVALID_LOGON, "The cleanup could not log on to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.DELETE_ALL_ERRORLOG, "Do you want to delete the error logs of all profiles?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.Err_LogFileNotExist, "There is no log file for the profile %1 yet.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Err_NoErrorLogToShow, "There is no error log to show.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' %1 ends the text after a line break, so the caller's details form the third line. If it
        ' is left empty, %1 and the CR LF before it are trimmed off.
        Add(AFM_Messages.NO_SECURITY_PERMISSION, "The operation could not be completed: access to the program's settings or files" & vbCrLf & "was refused, or the file system reported an error." & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.NOT_WRITE_PERMISSION_ALERT, "You do not have permission to read or write the program's settings in the registry." & vbCrLf & "Your settings may not be kept.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.DLL_NOT_FOUND, "A library that the program needs is missing from the program folder." & vbCrLf & "Please install the program again.", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' Schedule
        Add(AFM_Messages.CANT_DELETE_PARENT, "The tasks group cannot be deleted. Please select a task.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IMPROPER_SOURCE_DESTINATION, "Please select the task to edit, not the tasks group.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MODSC_NOTASKSELECTED, "Please select the task to modify.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MODSC_CANNOTMODIFY, "This task is running and cannot be modified now.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MODSC_CANNOTMODIFY_ENABLED, "This task is running. It cannot be enabled or disabled now.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.DELSC_NOTASKSELECTED, "Please select the task to delete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.DELSC_CANNOTDELETE, "This task is running and cannot be deleted now.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.DELSC_CONFIRM, "Do you want to delete the selected task?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.DELSC_ALL, "Do you want to delete all tasks?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Warning icon with only OK: the message reports the refusal and offers no choice.
        Add(AFM_Messages.REG_TRYREG_OPERATION, "The scheduler setting could not be saved, because access to the registry was refused.", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' Synchronization and its threads
        Add(AFM_Messages.ask_To_Cancel_Synchronization, "Do you want to stop the synchronization?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ask_To_stop_preview, "Do you want to stop the preview?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ask_To_Stop_Scheduled_Download_and_Install, "Do you want to stop the scheduled download and install?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ask_To_Stop_Scheduled_Download_Only, "Do you want to stop the scheduled download?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.Addl_Message__Synchronization_has_Stopped, "That synchronization has already ended.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Addl_Message__Synchronization_is_already_stopped, "The synchronization is already stopped.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.COMPARE_FAILED, "The folders could not be compared:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' The 1000 is part of the text only; nothing in this class checks it. %1 again separates
        ' the two sentences, so the caller's string decides whether they are split across lines.
        Add(AFM_Messages.COMPARE_LIMIT_REACHED, "The comparison stopped, because a list holds more than 1000 items.%1Please compare a smaller folder.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The shortest entry: a single line with no placeholder and an Error icon.
        Add(AFM_Messages.perm, "Permission denied.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.FileDeleteFromLocal, "The local file or folder could not be deleted.", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' File Manager: local side
        Add(AFM_Messages.Message_FileNotSelected, "Please select the local files or folders to upload.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Message_CantUpload, "Nothing can be uploaded from My Computer." & vbCrLf & "Please open a drive or a folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Message_TransferAlreadyInProgress, "A transfer is in progress. Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' %1 is the path or detail the caller passes, shown on its own line after the colon.
        Add(AFM_Messages.Message_NoSufficientFileLevelPermissions, "You do not have sufficient permissions for this file or folder:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.Message_CantDeleteFromMycomputer, "Items in My Computer cannot be deleted.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Message_DeletePromtMessage, "Do you want to delete the selected local files and folders?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.Message_DeleteSelect, "Please select the local files or folders to delete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.Message_InvalidFilter, "Please enter a file mask with an extension, for example *.txt.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' The doubled quote yields one quote character in the displayed list. This list leaves out
        ' the # that the profile-name texts include.
        Add(AFM_Messages.kInvalidName, "A name cannot contain any of the characters \ / : * ? "" < > |.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.kNoCreationInMyComputer, "No folder can be created in My Computer." & vbCrLf & "Please open a drive or a folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.kNoRenameInMyComputer, "Items in My Computer cannot be renamed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.kDirExists, "A folder with this name already exists. Please enter another name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.kNameForFile, "A file with this name already exists. Please enter another name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.eWait_FileOperation_inProgress, "A transfer is in progress." & vbCrLf & "Please wait until it has finished before you create a folder.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IDS_CANNOTRENAME, "This cannot be done while a transfer is in progress." & vbCrLf & "Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.eInvalidDragDrop_FromExplorerDisplay, "Nothing can be dropped on My Computer." & vbCrLf & "Please open a drive or a folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.eInvalidDragDrop_DriveNotAllowed, "A whole drive cannot be dropped here. Please drop files or folders.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.errCopyMoveUnderway, "A copy or move is in progress. Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.errNoCopyDrives, "A whole drive cannot be copied. Please select files or folders.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.errLocalCurrentFolderCantbe_myComputer, "Nothing can be pasted into My Computer." & vbCrLf & "Please open a drive or a folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.errLocalCopyWithNoFile, "Only files can be copied and pasted here. Folders are left out.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.errRestoreFromDBFail, "The paste could not be completed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' YesNo: the question after the line break is the choice that the returned DialogResult
        ' reports.
        Add(AFM_Messages.errError_ViewErrorLog, "Some items could not be processed." & vbCrLf & "Do you want to see the error log?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ERROR_LOCAL_FILESYSTEM, "The local file system reported an error:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.IDS_CANNOT_READ_DIRECTORY_OR_FILE, "The folder or file cannot be read:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.m_1701_PermissionsMissingForDirectory_s, "The folder cannot be accessed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' %1 is the folder path, placed mid-sentence. An empty one leaves "The folder  does not
        ' exist." with two spaces.
        Add(AFM_Messages.MSG_DIR_NOT_EXIST, "The folder %1 does not exist.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.MSG_SELECT_CONTENT_AT_LEAST, "Please select a file or folder to see its properties.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.FILE_NOT_OPENED_WITH, "The file could not be opened." & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.MSG_UNABLETO_DELETE_FILE, "The file or folder is in use, read-only or protected.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.FILE_UNABLE_TOBE_DELETED, "The file or folder could not be deleted. It may be in use or read-only.", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' File Manager: remote side and transfers
        Add(AFM_Messages.FILE_NOT_SELECTED, "Please select a file or folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.FILE_OPEN_IN_PROGRESS, "A file is being opened. Please wait until it has been downloaded.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_NOSELECTED, "Please select the remote files or folders to download.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_DOWNLOAD_NOTALLOWED, "Nothing can be downloaded into My Computer." & vbCrLf & "Please open a local drive or folder first.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_CANNOT_DOWNLOAD_DIR_LOCAL, "Nothing can be dropped on a drive in My Computer." & vbCrLf & "Please open the drive and drop the items into a folder.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' MSG_TRANSFERISON and MSG_DATATRANS_WAIT share their text with
        ' Message_TransferAlreadyInProgress, each under its own key.
        Add(AFM_Messages.MSG_TRANSFERISON, "A transfer is in progress. Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_DATATRANS_WAIT, "A transfer is in progress. Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_CLOSE_PREVIOUS_FILE_OPERATION, "Another file operation is still running." & vbCrLf & "Please wait until it has finished.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_DELLBL, "Do you want to delete the selected remote files and folders?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Another pair of members with identical entries, each added separately.
        Add(AFM_Messages.MSG_NOFILESFORDEL, "Please select the remote files or folders to delete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_NOSELECTED_FORDEL, "Please select the remote files or folders to delete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_NO_PREVIEW_FOUND, "Nothing is marked for transfer or deletion.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_DATA_TRANSFER_ERRORS_DUCCUR, "Errors occurred during the transfer." & vbCrLf & "Do you want to see the error log?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.ERROR_OPERATION_DIRECTLY, "Some items could not be processed on the server." & vbCrLf & "Do you want to see the error log?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.msg_OVERWRITE_COMPLETE_Upload, "The upload has finished, but some items were not uploaded." & vbCrLf & "Do you want to see the error log?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.MSG_REMEXCP, "The remote folder could not be opened:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.REMOTE_FOLDER_NOT_FOUND_MSG, "The remote folder could not be listed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages._MsgCouldNotCreateFolder, "The remote folder could not be created:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages._MsgCouldNotRenameFileDir, "The remote file or folder could not be renamed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages._MsgErrorWhileConnecting, "An error occurred while connecting to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' Same text as _MsgErrorWhileConnecting. The colon, the line break and %1 put the server's
        ' error on the second line.
        Add(AFM_Messages.ERROR_CONNECTING_SERVER, "An error occurred while connecting to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.FTP_N_CONNECTED_MSG, "Could not connect to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.DOWNLOAD_FAILED, "The download failed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.excp_msg_FTP, "The FTP server reported an error:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' No placeholder, and reported with the Information icon and only an OK button.
        Add(AFM_Messages.amiNoFilesMatchCriteria, "No files match the comparison.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.amiChangefilepreference, "The matching files are now selected in both lists.", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' File associations
        Add(AFM_Messages.MSG_CHOOSE_FILEASSOC, "Please select the file association to edit.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_CHOOSE_FILEASSOC_DEL, "Please select the file association to delete.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.MSG_CONFIRM_DEL_FILE, "Do you want to delete the selected file association?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Association checks are warnings about input the user must correct, and each offers only
        ' OK.
        Add(AFM_Messages.AFM_ASSOC_NAME_EXISTS, "An association with this name already exists. Please enter another name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_ASSOC_NAME_BLANK, "Please enter a name for the association.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_ASSOC_INVALID_EXTENSIONS, "Please enter the extensions as masks separated by commas, for example *.txt,*.htm.", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' Remote folder browser
        Add(AFM_Messages.msg_154_Remote_Folder_No_Selected_Err, "You have not selected a folder." & vbCrLf & "Please expand the remote listing and select the folder you want.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.msg_157_unable_to_Obtain_Remote_FolderListing, "The remote folder listing could not be obtained:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.msg_158_cannot_connect_to_server, "Cannot connect to the server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' Ignore and include lists
        Add(AFM_Messages.IDS_ITEM_ALREADY_EXISTS, "%1 is already in the list.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IGNORE_EXISTING, "%1 is already in the list.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.IDS_FAILURE_IN_INTERACTION_WITH_PARENT_WINDOW, "The item could not be opened:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.IDS_CANNOT_CONNECT_TO_FTP_SERVER, "Cannot connect to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.FTP_CANT_CONNECT, "Cannot connect to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.IDS_CANNOT_RETRIEVE_LIST_FROM_FTP_SERVER, "The listing could not be retrieved from the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.FTP_CANT_GET_LIST, "The listing could not be retrieved from the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.IDS_CANNOT_OPEN_LIST_FILE, "The list of file extensions could not be read:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.LIST_EXT_FILE_ASSOCIAITON, "The list of file extensions could not be read:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.DIR_READ_ERROR, "The folder cannot be read:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' Settings
        Add(AFM_Messages.AFM_NO_DIALUP, "No dial-up connection was found on this computer.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.AFM_INVALID_PROXY_NAME, "Please enter the proxy server name.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Offers the default proxy port 1080 as a Yes/No choice. The number appears only in the
        ' text, and this class does not apply it.
        Add(AFM_Messages.AFM_INVALID_PROXY_PORT, "The proxy port is empty or not a valid number." & vbCrLf & "Do you want to use the default proxy port 1080?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AFM_INVALID_PROXY_USERNAME, "Please enter the user name for the SOCKS 5 proxy.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_INVALID_PROXY_PASSWORD, "Please enter the password for the SOCKS 5 proxy.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_INVALID_KEEPALIVEINTERVAL, "Please enter a keep-alive interval of at least 1.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' The range 1 to 99 appears only in the text; nothing in this class enforces it.
        Add(AFM_Messages.AFM_DATA_TRANSFER_TIMEOUT, "Please enter a data transfer timeout from 1 to 99 seconds.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.AFM_LOGIN_COUNT, "Please enter at least 1 login retry.", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' Registration
        Add(AFM_Messages.msgSerialnointheirname, "Please enter the name that the key was issued to.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.msgSerialnointhiskey, "Please enter the registration key.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Error icon for a rejected key, while the two entries above, for empty fields, use the
        ' Warning icon.
        Add(AFM_Messages.msgAFMinvalidkey, "The registration key is not valid. Please check the name and the key.", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ' Backup and restoration
        Add(AFM_Messages.SITE_BACKUP_COMPLETED, "The backup has been completed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.SITE_RESTORE_COMPLETED, "The restoration has been completed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.BACKUP_CANCEL_CONFIRM, "Do you want to cancel the backup?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.RESTORE_CANCEL_CONFIRM, "Do you want to cancel the restoration?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Add(AFM_Messages.AFM_CONNECT_FAILED, "Could not connect to the FTP server:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.PSWD_BLANK, "The login details of this backup's profile could not be read." & vbCrLf & "Please select the backup again.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.REMOTE_FOLDER_FAIL, "The remote folders could not be listed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Add(AFM_Messages.NO_BACKUP, "Please select a backup.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' The doubled quotes around / yield "/" in the shown text, and the vbCrLf puts the two
        ' accepted kinds of destination on separate lines.
        Add(AFM_Messages.NO_RESTORE_DEST, "Please enter a valid destination: an existing local folder," & vbCrLf & "or a remote folder that starts with ""/"".", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Add(AFM_Messages.BACKUP_NO_ITEMS_SELECTED, "Please select the remote files and folders to back up.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Add(AFM_Messages.BACKUP_LABEL_BLANK, "Please enter a label for the backup.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' With Weekly as the first string, the shown text is: A backup with the label "Weekly"
        ' already exists. Please enter another label.
        Add(AFM_Messages.BACKUP_LABEL_EXISTS, "A backup with the label ""%1"" already exists. Please enter another label.", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ' Test connection from the profile properties
        Add(AFM_Messages.TestConnectionFailedNeedHost, "Please enter the FTP server's host name before testing the connection.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' The last entry added. Any member added after it must also be new to the table, or
        ' Dictionary.Add throws during type initialization.
        Add(AFM_Messages.TestConnectionFailed, "Test Connection failed:" & vbCrLf & "%1", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class
End Namespace
