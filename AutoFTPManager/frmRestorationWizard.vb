' Runs a wizard that restores one recorded backup of a profile, either into a local folder or onto
' the FTP server. The pages are panels shown one at a time by the Next and Back handlers, and
' picking a backup in the combo loads its record into objBackupStruct, which every later step
' reads. On Finish, a backup kept on the server is first downloaded over objFTP into a folder
' named after the backup label under the startup folder, while a local backup is read in place;
' szTempLocalDestination holds that source folder for all later path arithmetic. The source is
' then copied recursively to the local destination or uploaded under the remote destination
' folder, with a frmBackupProgress window showing progress and carrying the bCancel flag that the
' upload routines poll. fnRemoteFolder needs that progress window to exist, since it sets its
' cursor, and it replaces objFTP with a new engine.
Imports System.IO
Imports Microsoft.Win32
Imports AutoFTPManager.CP.Windows.Forms
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports acclIconComboBox.acclIconComboBox

Namespace AutoFTPManager
Public Class frmRestorationWizard

    Private lTotal, lCompressed As Long
    ''' <summary>
    ''' Set only on Finish: to the download folder under the startup folder for a server backup, or
    ''' to the backup's own folder for a local one. The download, upload and copy helpers strip its
    ''' length plus one separator from full paths to get relative ones, and IsInsideTempDestination
    ''' measures against it, so it must be set before any of them run.
    ''' </summary>
    Private szTempLocalDestination As String 'save the temporary download path of list items here
    ''' <summary>
    ''' Holds the most recent directory listing; the listing calls in browse, fnRemoteFolder and the
    ''' download helpers each overwrite it, and its items are read by 1-based index.
    ''' </summary>
    Public objDir As New cFTPDirList
    Private m_szRemoteRootFolder As String
    ''' <summary>
    ''' Created on Finish with this form passed in; its bCancel flag is checked after the download
    ''' and by the upload routines, which close it when the flag is set.
    ''' </summary>
    Private m_oFrmRestoreProgress As frmBackupProgress
    Private m_szProfile As String
    Private dlgFn As dlgSetValues
    ''' <summary>
    ''' Record of the backup chosen in the combo, replaced each time the selection changes; Finish
    ''' reads its remote flag, destination, label, compression flag and file list.
    ''' </summary>
    Private objBackupStruct As New structBackupInfo
    ''' <summary>
    ''' Set to True only when Finish gets through the transfer without a cancel or an exception.
    ''' </summary>
    Public m_bCompleted As Boolean = False
    Public m_bDecompressError As Boolean = False
    ''' <summary>
    ''' The wizard profile, read once in the constructor; it supplies the default local and remote
    ''' destination and the connection used for an upload when none is open.
    ''' </summary>
    Private objProfileRec As udtProfileRec
    Public WithEvents objFTP As New CSocksFTPEngine


    ''' <summary>
    ''' Reads the profile named by szProfile and seeds the destination box with its local folder.
    ''' The Next handler carries no Handles clause, so the AddHandler here is what wires it; without
    ''' it the Next button would do nothing.
    ''' </summary>
    Public Sub New(ByVal szProfile As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_szProfile = szProfile
        objProfileRec = ProfileRead(szProfile)
        txtRestoreDest.Text = objProfileRec.m_sLocalFolder
        AddHandler btnRestoreNext.Click, AddressOf btnRestoreNext_Click
    End Sub

    ''' <summary>
    ''' Places the wizard 50 pixels right of and 25 below its owner and shows the welcome page. The
    ''' form must be shown with an owner: with Owner at Nothing, Me.Owner.Left throws, the error
    ''' form is shown and the wizard closes.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            SetHelpString(Me, "StartingRestoreWizard.htm")
            Me.Left = Me.Owner.Left + 50
            Me.Top = Me.Owner.Top + 25
            pnlCmd.Visible = True
            PanelRestoreWizard.Visible = True
            PanelRestoreWizard.Left = 0
            PanelRestoreWizard.Top = 0
            panelRestoreStart.Top = 0
            panelRestoreStart.Left = 0
            panelRestoreStart.Visible = True
        Catch ex As Exception
            Dim frmSendError1 As New AutoFTPManager.frmSendError
            With frmSendError1
                .FormNameForBug = "frmRestorationWizard"
                .SubroutineNameForBug = "onLoad"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError1.ShowDialog()
            Me.Close()
        End Try
    End Sub


    Private Sub btnRestoreCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Steps one page back. From the backup page it restores the welcome texts, because the summary
    ''' page reuses the same start panel and overwrites them. From the start panel it only moves
    ''' when the Next button reads "&amp;Finish", that is on the summary page, going to the
    ''' destination page and turning Finish back into Next; on the welcome page it does nothing.
    ''' </summary>
    Private Sub btnRestoreBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreBack.Click
        If panelSelectBackup.Visible = True Then
            panelSelectBackup.Visible = False
            panelRestoreStart.Left = 0
            panelRestoreStart.Top = 0
            panelRestoreStart.Visible = True
            lblRestoreWelcome.Text = "Welcome to Restore Wizard"
            lblCompletion.Text = ""
            lblRestoreDescription.Text = "This wizard helps you to restore backup copy of data. The previous state of site " & _
            "can be retained. "
            lblRestoreContinue.Text = "To continue , click next"
            btnRestoreBack.Enabled = False
        ElseIf panelSelectDestination.Visible = True Then
            panelSelectDestination.Visible = False
            panelSelectBackup.Top = 0
            panelSelectBackup.Left = 0
            panelSelectBackup.Visible = True
        ElseIf panelRestoreStart.Visible = True Then
            If btnRestoreNext.Text = "&Finish" Then
                panelRestoreStart.Visible = False
                panelSelectDestination.Left = 0
                panelSelectDestination.Top = 0
                panelSelectDestination.Visible = True
                btnRestoreNext.Text = "&Next >"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Next moves through the pages: welcome, the backup to restore, the destination, then the
    ''' start panel again as the summary page, where the button reads "&amp;Finish". Finish restores
    ''' with the progress window: a backup kept on the server is first downloaded under the
    ''' startup folder, then the backup folder is copied to a local destination or uploaded to a
    ''' remote one. m_bCompleted tells frmSiteBackUp that it finished.
    ''' </summary>
    Private Sub btnRestoreNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Each page must pass validateAllInputs, which checks whichever page is visible,
            ' before the next panel is shown.
            If panelSelectBackup.Visible = True Then
                If Not validateAllInputs() Then
                    Exit Sub
                End If
                panelSelectBackup.Visible = False
                panelSelectDestination.Left = 0
                panelSelectDestination.Top = 0
                panelSelectDestination.Visible = True

            ElseIf panelSelectDestination.Visible = True Then
                If Not validateAllInputs() Then
                    Exit Sub
                End If
                panelSelectDestination.Visible = False
                ' The summary page is the start panel again with new texts; the "&Finish" caption
                ' set below is how later clicks and Back tell it from the welcome page.
                lblRestoreWelcome.Text = "Completing the Restore Wizard"
                lblRestoreDescription.Text = "Backup : " & comboSelectBackup.Text & vbCrLf & "Restore to : " & txtRestoreDest.Text
                lblCompletion.Text = "The wizard has all the information it needs to restore the backup."
                lblRestoreContinue.Text = "To start restoring, click Finish"
                btnRestoreNext.Text = "&Finish"
                panelRestoreStart.Left = 0
                panelRestoreStart.Top = 0
                panelRestoreStart.Visible = True

            ElseIf btnRestoreNext.Text = "&Finish" Then
                ' Both buttons are disabled for the run, so a second Finish cannot start while the
                ' transfer is going on.
                btnRestoreBack.Enabled = False
                btnRestoreNext.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                ' The progress window must exist before fnRemoteFolder and the transfer helpers
                ' run, as they set its cursor, label and bar and read its bCancel flag.
                m_oFrmRestoreProgress = New frmBackupProgress(Me)
                m_oFrmRestoreProgress.setValues(True, Me)
                Application.DoEvents()
                ModFnWriteStartStatmtToErrorLog(m_szProfile, Operations.OPER_RESTORE)

                If objBackupStruct.bRemoteBackup Then
                    ' A backup kept on the server is downloaded under the startup folder first.
                    szTempLocalDestination = Application.StartupPath & "\" & objBackupStruct.szBackupLabel
                    ' An existing folder of the same name is removed first, so files left from an
                    ' earlier restore are not uploaded or copied along with this backup.
                    If Directory.Exists(szTempLocalDestination) Then
                        Directory.Delete(szTempLocalDestination, True)
                    End If
                    Directory.CreateDirectory(szTempLocalDestination)
                    ' Connects with the profile named in the backup record and changes to its
                    ' remote folder; a failure is rethrown and lands in the FtpException or
                    ' general handler below.
                    fnRemoteFolder(ProfileRead(objBackupStruct.szProfileName))
                    downloadBackupItems()
                Else
                    ' Joins destination and label with exactly one backslash: "D:\Bak" and
                    ' "D:\Bak\" with label "Mon" both give "D:\Bak\Mon".
                    If objBackupStruct.szDestination.EndsWith("\") Then
                        szTempLocalDestination = objBackupStruct.szDestination & objBackupStruct.szBackupLabel
                    Else
                        szTempLocalDestination = objBackupStruct.szDestination & "\" & objBackupStruct.szBackupLabel
                    End If
                End If

                ' A cancel during the download skips the transfer step.
                If Not m_oFrmRestoreProgress.bCancel Then
                    If optRestoreRemotely.Checked Then
                        ' An upload reuses the connection left open by the download or by
                        ' browsing; otherwise it connects with the wizard profile.
                        If Not objFTP.IsConnected Then
                            fnRemoteFolder(objProfileRec)
                        End If
                        uploadDirectory(szTempLocalDestination)
                    Else
                        ' A local restore copies subfolders recursively and overwrites existing
                        ' files; this path does not read bCancel, so once started it runs to the
                        ' end.
                        RecursiveCopyFiles(szTempLocalDestination, txtRestoreDest.Text, True, True)
                    End If
                End If

                ' Logged whether or not the run was canceled, pairing the start statement above;
                ' the exception handlers log their own end statement.
                ModFnWriteEndStatmtToErrorLog(m_szProfile, Operations.OPER_RESTORE)
                Me.Cursor = Cursors.Arrow
                ' A cancel from the progress window has already closed the connection and the
                ' wizard.
                If Not m_oFrmRestoreProgress.bCancel Then
                    m_bCompleted = True
                    m_oFrmRestoreProgress.Dispose()
                    If objFTP.IsConnected Then
                        objFTP.FTPDisconnect()
                    End If
                    Me.Close()
                End If

            Else
                'the welcome page: go on to the choice of the backup
                panelRestoreStart.Visible = False
                ' The list is rebuilt each time the welcome page is left, so backups added or
                ' removed since the last visit are reflected; selecting its first item fires the
                ' selection handler that loads objBackupStruct.
                getBackupIds(comboSelectBackup)
                ' The no-backup label shows exactly when the combo came back empty.
                lblnobackup.Visible = (comboSelectBackup.Items.Count = 0)
                panelSelectBackup.Left = 0
                panelSelectBackup.Top = 0
                panelSelectBackup.Visible = True
                btnRestoreBack.Enabled = True
            End If

        Catch ex As FtpException
            ' When bCancel is set the handler returns without a message or log entry; otherwise it
            ' disposes the progress window, reports the connection failure, logs it and the end of
            ' the operation, and closes the wizard.
            Me.Cursor = Cursors.Arrow
            If m_oFrmRestoreProgress IsNot Nothing Then
                If m_oFrmRestoreProgress.bCancel Then
                    Exit Sub
                End If
                m_oFrmRestoreProgress.Dispose()
            End If
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
            ModFnWriteErrorStatmtToErrorLog(m_szProfile, "Error : " & ex.Message)
            ModFnWriteEndStatmtToErrorLog(m_szProfile, Operations.OPER_RESTORE)
            Me.Close()
        Catch ex As Exception
            ' Same cancel check as above; any other exception goes to the error report form, then
            ' the end of the operation is logged and the wizard closes.
            Me.Cursor = Cursors.Arrow
            If m_oFrmRestoreProgress IsNot Nothing Then
                If m_oFrmRestoreProgress.bCancel Then
                    Exit Sub
                End If
                m_oFrmRestoreProgress.Dispose()
            End If
            Dim frmSendError1 As New AutoFTPManager.frmSendError
            With frmSendError1
                .FormNameForBug = "frmRestorationWizard"
                .SubroutineNameForBug = "btnRestoreNext_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmSendError1.ShowDialog()
            ModFnWriteEndStatmtToErrorLog(m_szProfile, Operations.OPER_RESTORE)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the keep-alive settings from the general settings, then picks the FTPConnect
    ''' overload for the profile's proxy type: direct, SOCKS4, SOCKS4A, SOCKS5 with optional
    ''' authentication, or dial-up. A proxy type matching none of these cases leaves objFTP
    ''' unconnected without raising an error. The function sets no return value, so a failed connect
    ''' can only show as an exception.
    ''' </summary>
    Public Function ConnectToFTPServer(ByVal objProfile As udtProfileRec)
        Dim objRegGS As New frmSettings.udtGeneralSettings
        objRegGS = RegGetGeneralSettings()
        objFTP.SetFTPKeepAliveSettings(objRegGS.m_bEnableKeepAlive, _
                        objRegGS.m_iKeepAliveIntervalSecs, objRegGS.m_sKeepAliveCommand)

        Select Case objProfile.m_iProxyType
            Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                        objProfile.m_sPassWord, objProfile.m_iServerPort, Nothing, _
                        objProfile.m_bActive)
            Case FTPConnectionTypes.SOCKTYPE_SOCK4
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                        objProfile.m_sPassWord, objProfile.m_sProxyName, _
                        objProfile.m_iServerPort, objProfile.m_iProxyPort, Nothing, _
                        False)
            Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                objFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, _
                        objProfile.m_sPassWord, objProfile.m_sProxyName, _
                        objProfile.m_iServerPort, objProfile.m_iProxyPort, Nothing, _
                        False)
            Case FTPConnectionTypes.SOCKTYPE_SOCK5
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                        objProfile.m_sPassWord, objProfile.m_sProxyName, _
                        objProfile.m_bUseAunthentication, objProfile.m_iServerPort, _
                        objProfile.m_iProxyPort, objProfile.m_sLoginName, _
                        objProfile.m_sLoginPassWord, Nothing, False)
            Case FTPConnectionTypes.SOCKTYPE_DIALUP
                objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, _
                        objProfile.m_sPassWord, objProfile.m_bAutoDialUp, _
                        objProfile.m_sDialUpConnectionName, objProfile.m_iServerPort, _
                        Nothing, False, False)
        End Select
    End Function

    ''' <summary>
    ''' For a local restore, opens the folder browser with the new dialog style and puts the chosen
    ''' path in the destination box; a canceled dialog leaves the box as it was. For a remote
    ''' restore, it opens a connection for the profile shown on the backup page if none is open,
    ''' lists its remote folder, and lets the user pick a folder in frmRemoteFolder.
    ''' </summary>
    Private Sub btnBrowseDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDest.Click
        If optRestoreLocally.Checked Then
            Dim flags As CP.Windows.Forms.BrowseFlags = CType(0, CP.Windows.Forms.BrowseFlags)
            flags = flags Or CP.Windows.Forms.BrowseFlags.NewDialogStyle Or CP.Windows.Forms.BrowseFlags.AddUsageHint
            folderBrowser.BrowseFlags = flags
            If Not folderBrowser.ShowDialog(Me) Then Return
            ' Display the new path.
            txtRestoreDest.Text = folderBrowser.FolderPath
        ElseIf optRestoreRemotely.Checked Then
            ' The backup page shows the profile's description, so it is mapped back to a profile
            ' name before the profile is read.
            Dim objProfileRec As udtProfileRec = ProfileRead(GetProfileNameForDesc(txtRestoreProfile.Text))
            If objProfileRec.Equals(Nothing) Then
                ShowMsgBox(AFM_Message.AFM_Messages.PSWD_BLANK, Me)
                Return
            End If
            Me.Cursor = Cursors.WaitCursor
            ' A connection that is already open is reused as is, without changing folder; a
            ' failure here resets the cursor, shows the error and leaves the destination
            ' unchanged.
            If Not objFTP.IsConnected Then
                objFTP.SetFTPTimeOut(objProfileRec.m_iOperTimeout, objProfileRec.m_iDataTimeout)
                Try
                    ConnectToFTPServer(objProfileRec)
                    objFTP.FTPChangeDirectory(objProfileRec.m_sRemoteFolder)
                    objDir = objFTP.GetDirectoryListing()
                Catch ex As Exception
                    Me.Cursor = Cursors.Arrow
                    Debug.WriteLine("Error at Browse Remote Folder in Restoration")
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.REMOTE_FOLDER_FAIL, ex.Message, Me)
                    Return
                End Try
            End If
            Me.Cursor = Cursors.Arrow
            Dim objFTPEngine As CSocksFTPEngine = objFTP
            Dim frmFolderView As New frmRemoteFolder(objFTPEngine)
            objFTP = objFTPEngine
            ' Only an OK result copies the picked remote folder into the destination box.
            If frmFolderView.ShowDialog() = DialogResult.OK Then
                txtRestoreDest.Text = frmFolderView.m_sProfileRemoteFolder
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the combo with labels of backup records that belong to the wizard profile, reading
    ''' records in order until one comes back with no label, which marks the end; the file is closed
    ''' then. A local backup is listed only if it is still on disk: the folder destination\label, or
    ''' for a compressed backup the file destination\label.cab, so "D:\Bak" with "Mon" compressed
    ''' needs "D:\Bak\Mon.cab". Server backups are listed without any check. If anything was listed,
    ''' the first item is selected, which loads its record through the selection handler.
    ''' </summary>
    Public Function getBackupIds(ByRef comboSource As ComboBox)
        Dim objBackupFileHandler As New clsBackupFileHandling
        Dim objBakStruct As New structBackupInfo
        Dim szBackupDir As String
        comboSource.Items.Clear()
        comboSource.Text = ""
        ' The loop has no exit other than the end-of-records case inside it.
        While 1
            objBakStruct = objBackupFileHandler.readBackupRecord
            If objBakStruct.szBackupLabel Is Nothing Then
                objBackupFileHandler.closeBackupFile()
                If comboSource.Items.Count <> 0 Then
                    comboSource.SelectedIndex = 0
                    comboSource.Text = comboSource.SelectedItem
                End If
                Exit While

            End If
            If objBakStruct.szProfileName = m_szProfile Then
                If Not objBakStruct.bRemoteBackup Then
                    If Not objBakStruct.szDestination.EndsWith("\") Then
                        szBackupDir = objBakStruct.szDestination + "\" + objBakStruct.szBackupLabel
                    Else
                        szBackupDir = objBakStruct.szDestination + objBakStruct.szBackupLabel
                    End If
                    If objBakStruct.bCompressed Then
                        szBackupDir = szBackupDir & ".cab"
                        If File.Exists(szBackupDir) Then
                            comboSource.Items.Add(objBakStruct.szBackupLabel)
                        End If
                    ElseIf Not objBakStruct.bCompressed Then
                        If Directory.Exists(szBackupDir) Then
                            comboSource.Items.Add(objBakStruct.szBackupLabel)
                        End If
                    End If
                Else
                    comboSource.Items.Add(objBakStruct.szBackupLabel)
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Loads the chosen backup's record into objBackupStruct and shows its description, date,
    ''' profile description and compression type. The module flag m_iBackupRestoreFlag holds 2 only
    ''' for the lookup and is set to -1 after it. The "No Backup present" text is passed over
    ''' without a lookup.
    ''' </summary>
    Private Sub comboSelectBackup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboSelectBackup.SelectedIndexChanged
        If String.Compare(comboSelectBackup.Text, "No Backup present") <> 0 Then
            Dim objBackupFileHandler As New clsBackupFileHandling
            m_iBackupRestoreFlag = 2
            objBackupStruct = objBackupFileHandler.getBackupInformation(comboSelectBackup.Text)
            m_iBackupRestoreFlag = -1
            objBackupFileHandler.closeBackupFile()
            txtBackupDescr.Text = objBackupStruct.szDescription
            txtBackupDate.Text = objBackupStruct.szDate
            txtRestoreProfile.Text = GetProfileDescForName(objBackupStruct.szProfileName)
            If objBackupStruct.bCompressed Then
                txtBackupType.Text = "Backup with compressed data"
            Else
                txtBackupType.Text = "Backup without compression"
            End If

        End If
    End Sub


    ''' <summary>
    ''' Checks only the page that is visible: the backup page needs a label in the combo; the
    ''' destination page needs a non-blank destination that, for a local restore, is an existing
    ''' folder and, for a remote one, begins with "/", so "/www" passes and "www" does not. On any
    ''' other page it returns False without a message.
    ''' </summary>
    Public Function validateAllInputs() As Boolean
        If panelSelectBackup.Visible = True Then
            If comboSelectBackup.Text = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.NO_BACKUP, Me)
                Return False
            Else
                Return True
            End If
        ElseIf panelSelectDestination.Visible = True Then
            If txtRestoreDest.Text.Trim() = "" Then
                ShowMsgBox(AFM_Message.AFM_Messages.NO_RESTORE_DEST, Me)
                Return False
            ElseIf optRestoreLocally.Checked And Not Directory.Exists(txtRestoreDest.Text) Then
                ShowMsgBox(AFM_Message.AFM_Messages.NO_RESTORE_DEST, Me)
                txtRestoreDest.Focus()
                Return False
            ElseIf optRestoreRemotely.Checked And Not txtRestoreDest.Text.Trim().StartsWith("/") Then
                ShowMsgBox(AFM_Message.AFM_Messages.NO_RESTORE_DEST, Me)
                txtRestoreDest.Focus()
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function


    'downloads contents in the Backup Folder
    Private Function downloadBackupItems() As Boolean

        ' For an uncompressed backup, walks the first iNoOfFiles entries of the record's file
        ' list: a plain entry is a server folder fetched with downloadBackupDirectory, and an
        ' entry of the form *path*size is one file. A compressed backup is the single file
        ' label.cab in the destination folder, fetched into the temporary folder if the server
        ' lists it. Returns False only when that listing is empty.
        Dim itemCount As Integer
        Dim szFileName As String
        Dim lSize As Long
        Dim szLocalPath As String

        If Not objBackupStruct.bCompressed Then
            For itemCount = 0 To objBackupStruct.infoFiles.iNoOfFiles - 1
                szFileName = CStr(objBackupStruct.infoFiles.arLstFileNames.Item(itemCount))
                If Not szFileName.StartsWith("*") Then
                    downloadBackupDirectory(szFileName)
                Else
                    If szFileName.StartsWith("*") Then
                        szFileName = szFileName.Substring(1)
                        lSize = Val(szFileName.Substring(szFileName.IndexOf("*") + 1))
                        szFileName = szFileName.Substring(0, (szFileName.IndexOf("*")))
                        szLocalPath = Me.szTempLocalDestination + "\" + szFileName.Substring(Len(objBackupStruct.szDestination) + Len(objBackupStruct.szBackupLabel) + 2)
                        szLocalPath = szLocalPath.Replace("/", "\")
                        ' Entries whose relative part climbs out with ".." are skipped rather than
                        ' written outside the temporary folder.
                        If Not IsInsideTempDestination(szLocalPath) Then
                            Debug.WriteLine("Skipping file outside restore folder : " + szFileName)
                            Continue For
                        End If
                        ' The file's parent folder is created first, so nested files land in place
                        ' even when no folder entry came before them.
                        If Not Directory.Exists(szLocalPath.Substring(0, szLocalPath.LastIndexOf("\"))) Then
                            Directory.CreateDirectory(szLocalPath.Substring(0, szLocalPath.LastIndexOf("\")))
                        End If
                        objFTP.FileDownLoad(szFileName, szLocalPath, lSize)
                    End If
                End If
            Next
            Return True
        Else
            ' The server listing of that one path tells whether the archive exists and gives its
            ' size for the download; its items are 1-based.
            objDir = objFTP.GetDirectoryListing(objBackupStruct.szDestination + "/" + Me.objBackupStruct.szBackupLabel + ".cab")
            If objDir.Count <= 0 Then
                Return False
            Else
                ' Only a first listing entry named label.cab is downloaded; otherwise nothing is
                ' fetched, and True is still returned.
                If objDir.Item(1).m_sFileName = objBackupStruct.szBackupLabel + ".cab" Then
                    If Not Directory.Exists(szTempLocalDestination) Then
                        Directory.CreateDirectory(szTempLocalDestination)
                    End If
                    objFTP.FileDownLoad(objBackupStruct.szDestination + "/" + Me.objBackupStruct.szBackupLabel + ".cab", szTempLocalDestination + "\" + Me.objBackupStruct.szBackupLabel + ".cab", objDir.Item(1).m_lSize)
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirrors one server folder of the backup into the temporary folder: the local folder comes
    ''' from stripping the destination and label prefix as in downloadBackupItems, then each listed
    ''' entry except "." and ".." is either recursed into or downloaded with its listed size.
    ''' Failures are logged to the debug output and rethrown to the Finish handler. It returns
    ''' Nothing in every case.
    ''' </summary>
    Private Function downloadBackupDirectory(ByVal szDirName As String)
        ' Get each Files

        Dim itemCount As Integer
        Dim szLocalFileName As String
        Dim lFileSize As Long
        Dim szFileName As String
        Dim szLocalPath As String = szTempLocalDestination + "\" + szDirName.Substring(Len(objBackupStruct.szDestination) + Len(objBackupStruct.szBackupLabel) + 2)
        If Not IsInsideTempDestination(szLocalPath) Then
            Debug.WriteLine("Skipping folder outside restore folder : " + szDirName)
            Return Nothing
        End If
        If Not Directory.Exists(szLocalPath) Then
            Directory.CreateDirectory(szLocalPath)
        End If
        Try
            ' This replaces the shared objDir, which the loop below reads by index.
            objDir = objFTP.GetDirectoryListing(szDirName)

            For itemCount = 1 To objDir.Count
                If objDir.Item(itemCount).m_sFileName <> "." And objDir.Item(itemCount).m_sFileName <> ".." Then
                    If objDir.Item(itemCount).m_bDirectory Then
                        ' The recursive call replaces objDir with its own listing and relists its
                        ' parent, which is this folder, before it returns.
                        downloadBackupDirectory(objDir.Item(itemCount).m_sParentDir + "/" + objDir.Item(itemCount).m_sFileName)
                    ElseIf Not objDir.Item(itemCount).m_bDirectory Then
                        lFileSize = objDir.Item(itemCount).m_lSize
                        szFileName = objDir.Item(itemCount).m_sParentDir + "/" + objDir.Item(itemCount).m_sFileName
                        szLocalFileName = szTempLocalDestination + "\" + szFileName.Substring(Len(objBackupStruct.szDestination) + Len(objBackupStruct.szBackupLabel) + 2)
                        szLocalFileName = szLocalFileName.Replace("/", "\")
                        If Not IsInsideTempDestination(szLocalFileName) Then
                            Debug.WriteLine("Skipping file outside restore folder : " + szFileName)
                            Continue For
                        End If

                        ' An older local copy is removed before the download.
                        If File.Exists(szLocalFileName) Then
                            File.Delete(szLocalFileName)
                        End If
                        If Not Directory.Exists(szLocalFileName.Substring(0, szLocalFileName.LastIndexOf("\"))) Then
                            Directory.CreateDirectory(szLocalFileName.Substring(0, szLocalFileName.LastIndexOf("\")))
                        End If

                        objFTP.FileDownLoad(szFileName, szLocalFileName, lFileSize)
                        Debug.WriteLine("File downloaded : " + szFileName)
                    End If
                End If
            Next
            ' When the folder is the backup destination itself, no parent listing is made.
            If szDirName = objBackupStruct.szDestination Then
                Return Nothing
            Else
                ' Taking the path up to the last "/" gives the parent, so "/bak/Mon/a" gives
                ' "/bak/Mon"; relisting it puts back the listing the caller's loop is walking.
                Dim szParentDir As String = szDirName.Substring(0, szDirName.LastIndexOf("/"))
                objDir = objFTP.GetDirectoryListing(szParentDir)
            End If

        Catch ex As FtpException
            Debug.WriteLine("Error at Download Backup Directory")
            Throw ex
        Catch ex As Exception
            Debug.WriteLine("Error at Download Backup Directory")
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Tells whether a path resolves to the temporary folder or somewhere under it. Both sides go
    ''' through Path.GetFullPath, so "..", "." and forward slashes are resolved first, and the
    ''' comparison ignores case. The base always ends in a separator, so for temp "C:\App\Mon" the
    ''' path "C:\App\Mon\a\x" passes, "C:\App\Mon2\x" is rejected, and "C:\App\Mon\..\x", which
    ''' resolves to "C:\App\x", is rejected.
    ''' </summary>
    Private Function IsInsideTempDestination(ByVal szPath As String) As Boolean
        Dim szBase As String = Path.GetFullPath(szTempLocalDestination + "\")
        If Not szBase.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            szBase = szBase + Path.DirectorySeparatorChar
        End If
        Dim szFull As String = Path.GetFullPath(szPath)
        ' The folder itself, given without a trailing separator, counts as inside.
        If Not szFull.EndsWith(Path.DirectorySeparatorChar.ToString) AndAlso _
            String.Equals(szFull + Path.DirectorySeparatorChar, szBase, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return szFull.StartsWith(szBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Uploads the restore source folder under the remote destination: each subfolder is created on
    ''' the server and filled by uploadSubContentsForDirectory, then the root files are uploaded in
    ''' binary mode. A server path is the destination box text, a slash and the path relative to
    ''' szTempLocalDestination with backslashes turned into slashes, so temp "C:\App\Mon", folder
    ''' "C:\App\Mon\a" and destination "/www" give "/www/a". A cancel, checked on entry and before
    ''' each root file, closes the progress window and stops.
    ''' </summary>
    Private Function uploadDirectory(ByVal szDirName As String)
        Dim lProgress As Integer

        Dim RootDir As New DirectoryInfo(szDirName)
        If m_oFrmRestoreProgress.bCancel = True Then
            m_oFrmRestoreProgress.Close()
            Exit Function
        End If
        For Each d As DirectoryInfo In RootDir.GetDirectories()

            ' The bar is the items handled so far plus one, times 100, over the entry count of the
            ' backup's file list: with two items done and four entries, (2 + 1) * 100 / 4 = 75.
            m_oFrmRestoreProgress.ProgressBar1.Value = ((lProgress + 1) * 100) / objBackupStruct.infoFiles.arLstFileNames.Count

            Dim szDest As String = txtRestoreDest.Text + "/" + d.FullName.Substring(Len(szTempLocalDestination) + 1)
            szDest = szDest.Replace("\", "/")

            m_oFrmRestoreProgress.Label1.Text = "Uploading Folder: " + d.FullName
            Application.DoEvents()
            lProgress = lProgress + 1
            ' An FtpException from creating the folder does not stop the upload; the folder's
            ' contents are uploaded either way.
            Try
                objFTP.CreateFTPDirectory(szDest)
            Catch ftpe As FtpException
                'Change directory does not work for Directory exists so this is a dirty chek,
                'but let it be
                If ftpe.m_nNumber <> -2147220367 Then
                    GoTo labelDirExists
                End If
            End Try
labelDirExists:
            uploadSubContentsForDirectory(d.FullName)
        Next

        ' Get each Files
        Dim f As FileInfo
        Dim Count As Integer = 0
        For Each f In RootDir.GetFiles("*")
            m_oFrmRestoreProgress.ProgressBar1.Value = ((lProgress + 1) * 100) / objBackupStruct.infoFiles.arLstFileNames.Count
            If m_oFrmRestoreProgress.bCancel = True Then
                m_oFrmRestoreProgress.Close()
                Exit Function
            End If

            Dim szDest As String = txtRestoreDest.Text + "/" + f.FullName.Substring(Len(szTempLocalDestination) + 1)
            szDest = szDest.Replace("\", "/")
            m_oFrmRestoreProgress.Label1.Text = "Uploading File: " + f.FullName
            Application.DoEvents()
            lProgress = lProgress + 1
            objFTP.FileUpLoad(f.FullName, szDest, FTPTransferType.TRANSFER_IMAGE)
            Count = Count + 1
        Next f

        If RootDir.FullName = Me.szTempLocalDestination Then
            Exit Function
        End If
        Dim szLocalSearchFolder, szRemoteFolder As String
        szLocalSearchFolder = System.String.Copy(RootDir.Parent.FullName)	   'This holds parent Directory Information.
        'for Sub folder Searching
        szRemoteFolder = System.String.Copy(RootDir.Parent.FullName)     'This holds Parent Directory Name
    End Function

    ''' <summary>
    ''' Opens a fresh connection for a profile and lists its remote folder into objDir. It needs
    ''' m_oFrmRestoreProgress to be set, since it switches that window's cursor, and it replaces
    ''' objFTP with a new engine, so the upload and later IsConnected checks see this connection.
    ''' Errors from connecting and from changing folder reset the cursor and are rethrown for the
    ''' caller to report.
    ''' </summary>
    Public Function fnRemoteFolder(ByVal objProfileRec As udtProfileRec)
        Try
            Application.DoEvents()
            m_oFrmRestoreProgress.Cursor = Cursors.WaitCursor  'change form cursor 
            objFTP = New CSocksFTPEngine
            objFTP.SetFTPTimeOut(objProfileRec.m_iOperTimeout, objProfileRec.m_iDataTimeout)
            ConnectToFTPServer(objProfileRec)
        Catch ex As Exception
            m_oFrmRestoreProgress.Cursor = Cursors.Arrow
            Debug.WriteLine("Error at fnRemoteFolder in Restoration")
            Throw ex
        End Try
        Try
            Application.DoEvents()
            objFTP.FTPChangeDirectory(objProfileRec.m_sRemoteFolder)
            objDir = objFTP.GetDirectoryListing()
        Catch ex As Exception
            m_oFrmRestoreProgress.Cursor = Cursors.Arrow
            Debug.WriteLine("Error at fnRemoteFolder in Restoration")
            Throw ex
        End Try
        m_oFrmRestoreProgress.Cursor = Cursors.Arrow    		'change form cursor to default
    End Function

    ''' <summary>
    ''' Choosing local restore resets the destination to the profile's local folder, which the
    ''' destination page then checks exists.
    ''' </summary>
    Private Sub optRestoreLocally_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRestoreLocally.Click
        If optRestoreLocally.Checked = True Then
            txtRestoreDest.Text = objProfileRec.m_sLocalFolder
        End If
    End Sub

    ''' <summary>
    ''' Choosing remote restore resets the destination to the profile's remote folder, which must
    ''' begin with "/" to pass the destination page.
    ''' </summary>
    Private Sub optRestoreRemotely_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRestoreRemotely.Click
        If optRestoreRemotely.Checked = True Then
            txtRestoreDest.Text = objProfileRec.m_sRemoteFolder
        End If
    End Sub

    ''' <summary>
    ''' Copies the restore source into the local destination, updating the progress window for each
    ''' top-level folder and file. Each file is first copied without overwrite; any exception then
    ''' leads, when overWrite is True, to a second copy that overwrites, and a failure of that copy
    ''' goes up to the Finish handler. With overWrite False the file is logged and skipped.
    ''' Subfolders are created in the destination and filled by RecursiveCopySubContents.
    ''' </summary>
    Private Sub RecursiveCopyFiles(ByVal sourceDir As String, ByVal destDir As String, ByVal fRecursive As Boolean, ByVal overWrite As Boolean)

        ' Both paths get a trailing separator so names can be appended directly.
        If Not sourceDir.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            sourceDir = sourceDir + Path.DirectorySeparatorChar
        End If

        If Not destDir.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            destDir = destDir + Path.DirectorySeparatorChar
        End If

        Dim dirNames() As String, fileNames() As String
        Dim i, iCount As Integer
        Dim szDirName, szFIleName As String
        If (fRecursive = True) Then
            dirNames = Directory.GetDirectories(sourceDir)

            For i = 0 To dirNames.GetUpperBound(0)
                ' Takes the last part of the path, so "C:\T\a" gives "a".
                szDirName = Path.GetFileName(dirNames(i))
                ' Progress counts top-level folders and files against the entry count of the
                ' backup's file list, as in uploadDirectory.
                m_oFrmRestoreProgress.ProgressBar1.Value = ((iCount + 1) * 100) / objBackupStruct.infoFiles.arLstFileNames.Count
                iCount = iCount + 1
                m_oFrmRestoreProgress.Label1.Text = "Transferring Folder: " + szDirName
                Application.DoEvents()
                Directory.CreateDirectory(destDir + szDirName)
                RecursiveCopySubContents(dirNames(i), destDir + szDirName, fRecursive, overWrite)
            Next
        End If

        fileNames = Directory.GetFiles(sourceDir)

        For i = 0 To fileNames.GetUpperBound(0)
            m_oFrmRestoreProgress.ProgressBar1.Value = ((iCount + 1) * 100) / objBackupStruct.infoFiles.arLstFileNames.Count
            m_oFrmRestoreProgress.Label1.Text = "Transferring File: " + fileNames(i)
            Application.DoEvents()
            szFIleName = Path.GetFileName(fileNames(i))
            ' Attempt to copy file; 
            ' if exception occurs, we'll know about it.
            iCount = iCount + 1
            Try

                File.Copy(fileNames(i), destDir + szFIleName, False)
                Debug.WriteLine("Copied " & szFIleName & " to " & destDir)

            Catch ex As Exception
                ' Conditionally check for exception
                ' reason.

                If overWrite = False Then

                    ' Report error.
                    Debug.WriteLine("Skipping..." & ex.Message)

                Else

                    ' Overwrite the file.
                    File.Copy(fileNames(i), destDir + szFIleName, True)
                    Debug.WriteLine("Overwriting old " & szFIleName & " in " & destDir)

                End If

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Copies one folder tree below the top level with the same create, copy and overwrite rules
    ''' but without touching the progress window, recursing into each subfolder before copying its
    ''' own files.
    ''' </summary>
    Private Sub RecursiveCopySubContents(ByVal sourceDir As String, ByVal destDir As String, ByVal fRecursive As Boolean, ByVal overWrite As Boolean)

        If Not sourceDir.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            sourceDir = sourceDir + Path.DirectorySeparatorChar
        End If

        If Not destDir.EndsWith(Path.DirectorySeparatorChar.ToString) Then
            destDir = destDir + Path.DirectorySeparatorChar
        End If

        Dim dirNames() As String, fileNames() As String
        Dim i, iCount As Integer
        Dim szDirName, szFIleName As String
        If (fRecursive = True) Then
            dirNames = Directory.GetDirectories(sourceDir)

            For i = 0 To dirNames.GetUpperBound(0)
                szDirName = Path.GetFileName(dirNames(i))

                Directory.CreateDirectory(destDir + szDirName)
                RecursiveCopySubContents(dirNames(i), destDir + szDirName, fRecursive, overWrite)
            Next
        End If

        fileNames = Directory.GetFiles(sourceDir)

        For i = 0 To fileNames.GetUpperBound(0)
            szFIleName = Path.GetFileName(fileNames(i))

            ' Attempt to copy file; 
            ' if exception occurs, we'll know about it.

            Try

                File.Copy(fileNames(i), destDir + szFIleName, False)
                Debug.WriteLine("Copied " & szFIleName & " to " & destDir)

            Catch ex As Exception
                ' Conditionally check for exception
                ' reason.

                If overWrite = False Then
                    ' Report error.
                    Debug.WriteLine("Skipping..." & ex.Message)
                Else
                    ' Overwrite the file.
                    File.Copy(fileNames(i), destDir + szFIleName, True)
                    Debug.WriteLine("Overwriting old " & szFIleName & " in " & destDir)
                End If
            End Try

        Next
    End Sub


    ''' <summary>
    ''' Uploads one local subfolder tree below the top level, creating each nested server folder
    ''' before recursing into it and uploading files in binary mode, with the same server path
    ''' mapping as uploadDirectory. It does not move the progress bar. A cancel seen on entry or
    ''' before a file closes the progress window and returns to the caller, whose own cancel checks
    ''' stop it as well.
    ''' </summary>
    Private Function uploadSubContentsForDirectory(ByVal szDirName As String)

        Dim RootDir As New DirectoryInfo(szDirName)

        If m_oFrmRestoreProgress.bCancel = True Then
            m_oFrmRestoreProgress.Close()
            Exit Function
        End If
        For Each d As DirectoryInfo In RootDir.GetDirectories()

            Dim szDest As String = txtRestoreDest.Text + "/" + d.FullName.Substring(Len(szTempLocalDestination) + 1)
            szDest = szDest.Replace("\", "/")
            ' As in uploadDirectory, a failure to create the folder does not stop its contents
            ' from being uploaded.
            Try
                objFTP.CreateFTPDirectory(szDest)
            Catch ftpe As FtpException
                'Change directory does not work for Directory exists so this is a dirty chek,
                'but let it be
                If ftpe.m_nNumber <> -2147220367 Then
                    GoTo labelDirExists
                End If
            End Try
labelDirExists:
            uploadSubContentsForDirectory(d.FullName)
        Next

        Dim f As FileInfo
        Dim Count As Integer = 0
        For Each f In RootDir.GetFiles("*")
            'check for cancel click here
            If m_oFrmRestoreProgress.bCancel = True Then
                m_oFrmRestoreProgress.Close()
                Exit Function
            End If
            Dim szDest As String = txtRestoreDest.Text + "/" + f.FullName.Substring(Len(szTempLocalDestination) + 1)
            szDest = szDest.Replace("\", "/")
            objFTP.FileUpLoad(f.FullName, szDest, FTPTransferType.TRANSFER_IMAGE)
            Count = Count + 1
        Next f

        If RootDir.FullName = Me.szTempLocalDestination Then
            Exit Function
        End If
        Dim szLocalSearchFolder, szRemoteFolder As String
        szLocalSearchFolder = System.String.Copy(RootDir.Parent.FullName)	   'This holds parent Directory Information.
        'for Sub folder Searching
        szRemoteFolder = System.String.Copy(RootDir.Parent.FullName)     'This holds Parent Directory Name
    End Function


    ''' <summary>
    ''' Has the shape of an AsyncCallback. When the progress window's cancel flag is set it
    ''' disconnects the engine and closes the wizard; otherwise it does nothing.
    ''' </summary>
    Public Sub finishedRestoration(ByVal ar As System.IAsyncResult)
        If m_oFrmRestoreProgress.bCancel Then
            objFTP.FTPDisconnect()
            Dim abortException As New cAbortException("Restoration Aborted")
            Me.Close()
        End If
    End Sub


End Class
End Namespace
