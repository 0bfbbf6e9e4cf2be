' Runs a wizard that backs up an FTP profile's remote folder into a folder named after the backup
' label, either the whole folder or items the user ticks in a remote browser, and also replays a
' stored backup for the scheduler without showing the form. The wizard buttons move between pages
' by swapping which panel is visible. The source page connects through objFTP and lists folders
' into lstRemote. It keeps each folder's tick states in arLstChecked, parallel to the entries of
' comboRemote, while arLstItemsSelected holds the chosen paths. Finish and
' invokeBackupFromScheduler both go through doBackup, which connects if needed, copies files
' through downloadBackupItems and downloadBackupDirectory, and writes the backup record. A wait
' cursor marks the form as busy, and several handlers return at once while it is set.
Option Explicit On
Imports AutoFTPManager.AFMProfileFunctions
Imports System.IO

Namespace AutoFTPManager
Public Class frmBackupWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Image table and image list handed to showRemoteFolder each time the remote list is filled;
    ''' they live on the form so every listing uses the same ones.
    ''' </summary>
    Private m_hashFMTblImg As New Hashtable
    Private m_imlRemoteList As New ImageList

    ''' <summary>
    ''' FTP engine used both for browsing and for downloading. optSpecific_CheckedChanged replaces
    ''' it with a new engine after disconnecting, and OnClosing sets it to Nothing, which is why
    ''' several paths test it for Nothing.
    ''' </summary>
    Public WithEvents objFTP As New CSocksFTPEngine

    ''' <summary>
    ''' Latest directory listing from objFTP, indexed from 1. Each listing call overwrites it,
    ''' including the recursive calls in downloadBackupDirectory, so a loop over it stays valid only
    ''' until the next listing.
    ''' </summary>
    Public objDir As New cFTPDirList

    ''' <summary>
    ''' One ArrayList per comboRemote entry, at the same index, holding the state image index of
    ''' each row of that folder as last seen: 0 unticked, 1 ticked, and 2, which the aggregation
    ''' functions return for a folder with mixed states. addItemToRemoteCombo grows it with ReDim
    ''' Preserve to an upper bound equal to the item count, so the last slot stays Nothing until the
    ''' next folder is added.
    ''' </summary>
    Private arLstChecked() As ArrayList
    Private arLstItemsSelected As New ArrayList

    ''' <summary>
    ''' The backup record built up across the wizard: the profile name from the constructor; label,
    ''' description and flags at Finish; date, status and file list in doBackup. The scheduler
    ''' replaces it with the stored record.
    ''' </summary>
    Private objBackupStruct As structBackupInfo = New structBackupInfo
    Private objFilesInfo As structFiles
    ''' <summary>
    ''' Profile settings for connecting, for the remote folder and for the default destination; read
    ''' in the constructor, or by invokeBackupFromScheduler for a scheduled run.
    ''' </summary>
    Private objProfileRec As udtProfileRec
    Dim lToBeCompressed, lCompressed As Long
    Dim iResizeCompressProgress As Integer
    ''' <summary>
    ''' Folder under which destination\label is made: the chosen local folder without a trailing
    ''' backslash, or the application's startup folder for a remote backup. Set in
    ''' downloadBackupItems and read by every path calculation after that.
    ''' </summary>
    Dim szTempLocalDestination As String
    ''' <summary>
    ''' Progress window of the running backup; its bCancel flag is polled between items and between
    ''' files to stop the copy.
    ''' </summary>
    Dim m_oFrmBakupProgress As frmBackupProgress

    Dim dlgFn As dlgSetValues
    ''' <summary>
    ''' True only on the invokeBackupFromScheduler path; doBackup then keeps the stored item list
    ''' and destination, and downloadBackupItems does not rewrite the entries.
    ''' </summary>
    Dim m_bFromScheduler As Boolean
    ''' <summary>
    ''' Set to 1 by MouseDown on lstRemote and back to 0 by MouseUp, so a release counts only when
    ''' the press began on the list.
    ''' </summary>
    Dim mousecount As Integer

    ''' <summary>
    ''' Column order of the remote list rows; the code reads SubItems(1) for the size and
    ''' SubItems(4) for the attribute text, whose leading "d" marks a folder.
    ''' </summary>
    Private Enum RemoteIndex
        Name
        Size
        Type
        [Date]
        Attrib
    End Enum

    ''' <summary>
    ''' Set only through the item-limit branch in downloadBackupItems; Finish then shows the data
    ''' transfer dialog.
    ''' </summary>
    Dim m_bDataTransferExceeded As Boolean = False
    Public m_bCompleted As Boolean = False
    Public m_bCompressError As Boolean = False
    ''' <summary>
    ''' Set by a Space key press in lstRemote_KeyUp from the row's state, so btnSelectSource_Click
    ''' toggles the row whatever the button caption says.
    ''' </summary>
    Public m_bspaceflag As Boolean = False

    ''' <summary>
    ''' Wizard for a named profile: reads the profile record used for connecting, for the remote
    ''' folder and for the default local destination. btnNext has no Handles clause, so each
    ''' constructor must add its click handler or Next would do nothing.
    ''' </summary>
    Public Sub New(ByVal szProfileName As String)
        MyBase.New()

        InitializeComponent()

        'set the profile name
        objBackupStruct.szProfileName = szProfileName

        'read the profile details 
        objProfileRec = ProfileRead(szProfileName)

        'set the destination directory of the backup and select the destination option to locally
        txtDestination.Text = objProfileRec.m_sLocalFolder

        AddHandler btnNext.Click, AddressOf btnNext_Click
    End Sub

    ''' <summary>
    ''' Leaves objProfileRec unset; invokeBackupFromScheduler loads it from the stored backup before
    ''' anything reads it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        AddHandler btnNext.Click, AddressOf btnNext_Click
    End Sub

    ''' <summary>
    ''' The form is placed relative to Owner, so it must be shown with an owner form; the start
    ''' panel is moved to the top-left corner to serve as the welcome page.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Call SetHelpString(Me, "StartingBackupWizard.htm")

        'set the location of the form
        Me.Left = Owner.Left + 50
        Me.Top = Owner.Top + 25

        'set the location and visibility of the start panel 
        Me.panelStart.Visible = True
        Me.panelStart.Left = 0
        Me.panelStart.Top = 0

    End Sub

    ''' <summary>
    ''' Steps back one page. The panelBackupStart branch treats that page as the summary and returns
    ''' to the destination page. Resetting the Next caption there matters because btnNext_Click runs
    ''' the backup whenever the caption reads "&amp;Finish".
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        ' A wait cursor means a listing or a backup is in progress, and paging away is ignored
        ' then.
        If Me.Cursor Is Cursors.WaitCursor Then
            Exit Sub
        End If

        'if the panel for backup selection is visible set the backup start panel visibility as true
        If Me.panelBackupWhat.Visible Then
            Me.panelBackupWhat.Visible = False
            Me.panelBackupStart.Visible = True

            'set the other controls too
            Me.lblWelcomeTitle.Text = "Welcome to Backup Wizard"
            Me.lblDetails.Text = "This wizard helps you to create a Backup copy of data. In the event of site failure or loss of data, you can use Backup copy to restore your data."
            Me.lblCompletion.Text = ""
            Me.lblToContinue.Text = "To continue , click next"
            Me.btnBack.Enabled = False

        ElseIf Me.panelSelectSource.Visible Then

            Me.panelSelectSource.Visible = False
            'to that of whatis visible
            Me.panelBackupWhat.Left = 0
            Me.panelBackupWhat.Top = 0
            'as to set the panel to visible
            Me.panelBackupWhat.Visible = True

        ElseIf Me.panelSelectDestination.Visible Then

            ' The destination page was reached from the source page only for a specific-items
            ' backup, so that option decides which page Back returns to.
            Me.panelSelectDestination.Visible = False

            If (Me.optSpecific.Checked) Then
                'setting the location of the panel for source selection form to that of existing one
                'i.e., to that of whatis visible
                Me.panelSelectSource.Left = 0
                Me.panelSelectSource.Top = 0
                'as to set the panel to visible
                Me.panelSelectSource.Visible = True
            Else
                Me.panelBackupWhat.Left = 0
                Me.panelBackupWhat.Top = 0
                'as to set the panel to visible
                Me.panelBackupWhat.Visible = True
            End If

        ElseIf Me.panelBackupStart.Visible Then

            Me.panelBackupStart.Visible = False

            'set the location of the destination selection panel to that of the existing one
            Me.panelSelectDestination.Left = 0
            Me.panelSelectDestination.Top = 0
            Me.panelSelectDestination.Visible = True
            Me.btnNext.Text = "&Next >"

        End If

    End Sub

    ''' <summary>
    ''' Next moves through the pages: welcome, what to back up, the source page (specific items
    ''' only), the destination page, then panelBackupStart again as the summary page, where the
    ''' button reads "&amp;Finish". Finish runs the backup with the progress window and closes the
    ''' wizard; m_bCompleted tells frmSiteBackUp that it finished.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Me.Cursor Is Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            ' Pages are told apart by which panel is visible. panelBackupStart serves as both the
            ' welcome and the summary page, so the "&Finish" caption test must come after the
            ' panel tests and before the final Else, which handles the welcome page.
            If Me.panelBackupWhat.Visible Then

                Me.panelBackupWhat.Visible = False
                If Me.optSpecific.Checked Then
                    Me.panelSelectSource.Left = 0
                    Me.panelSelectSource.Top = 0
                    Me.panelSelectSource.Visible = True
                    ' The site is listed once. optSpecific_CheckedChanged drops the connection
                    ' when the choice changes, so the site is listed again after that.
                    If Not objFTP.IsConnected() Then
                        ' The wait label is shown, and DoEvents lets it paint, before the blocking
                        ' connect and listing.
                        Me.lblWait.Visible = True
                        Application.DoEvents()
                        fnRemoteFolder()
                    End If
                Else
                    Me.panelSelectDestination.Left = 0
                    Me.panelSelectDestination.Top = 0
                    Me.panelSelectDestination.Visible = True
                End If

            ElseIf Me.panelSelectSource.Visible Then

                ' A specific-items backup needs at least one ticked item; the tick handlers on the
                ' source page fill arLstItemsSelected.
                If arLstItemsSelected.Count = 0 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.BACKUP_NO_ITEMS_SELECTED, Me)
                    Exit Sub
                End If
                Me.panelSelectSource.Visible = False
                Me.panelSelectDestination.Left = 0
                Me.panelSelectDestination.Top = 0
                Me.panelSelectDestination.Visible = True

            ElseIf Me.panelSelectDestination.Visible Then

                ' The label becomes a folder name and the key the backup record is looked up by,
                ' so it must not be blank; txtIdentifier_KeyPress already keeps out characters not
                ' allowed in names.
                If Me.txtIdentifier.Text.Trim() = "" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.BACKUP_LABEL_BLANK, Me)
                    Me.txtIdentifier.Focus()
                    Exit Sub
                End If
                ' A local destination must exist. A remote one is only checked to start with "/",
                ' as it is a path on the FTP server: "backup" chosen remotely fails and "/backup"
                ' passes.
                If Me.txtDestination.Text.Trim() = "" Or (Me.optLocally.Checked And Not Directory.Exists(Me.txtDestination.Text)) _
                    Or (Me.optRemotely.Checked And Not Me.txtDestination.Text.Trim().StartsWith("/")) Then
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.MSG_DIR_NOT_EXIST, Me.txtDestination.Text, Me)
                    Me.txtDestination.Focus()
                    Exit Sub
                End If
                ' The duplicate-label lookup is done before the summary page, so a clash is caught
                ' while the user can still change the label.
                Dim objBackupFile As New clsBackupFileHandling
                Dim bLabelExists As Boolean = objBackupFile.checkForExistance(Me.txtIdentifier.Text.Trim())
                objBackupFile.closeBackupFile()
                If bLabelExists Then
                    ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.BACKUP_LABEL_EXISTS, Me.txtIdentifier.Text.Trim(), Me)
                    Me.txtIdentifier.Focus()
                    Exit Sub
                End If

                'the start panel shows the summary before the backup starts
                Me.panelSelectDestination.Visible = False
                Me.lblWelcomeTitle.Text = "Completing the Backup Wizard"
                Me.lblDetails.Text = "Backup Name : " & Me.txtIdentifier.Text.Trim() & vbCrLf & _
                    "Stored in : " & Me.txtDestination.Text & vbCrLf & "Backup of : " & objProfileRec.m_sHostName & objProfileRec.m_sRemoteFolder
                Me.lblCompletion.Text = "The wizard has all the information it needs to back up the site."
                Me.lblToContinue.Text = "To start the backup, click Finish"
                Me.btnNext.Text = "&Finish"
                Me.panelBackupStart.Visible = True

            ElseIf Me.btnNext.Text = "&Finish" Then

                ' Values are read from the form only at Finish, so changes made after going Back
                ' and then Next again are taken.
                objBackupStruct.szBackupLabel = Me.txtIdentifier.Text.Trim()
                objBackupStruct.szDescription = Me.txtDescription.Text
                objBackupStruct.bRemoteBackup = Me.optRemotely.Checked
                ' The compression options are not used (hidden on the form).
                objBackupStruct.bCompressed = False
                objBackupStruct.overwriteflag = Me.Chkoverwrite.Checked

                ' The wait cursor and disabled buttons stop other handlers while doBackup runs on
                ' this thread; DoEvents lets the progress window paint first.
                Me.Cursor = Cursors.WaitCursor
                Me.btnBack.Enabled = False
                Me.btnNext.Enabled = False
                m_oFrmBakupProgress = New frmBackupProgress(Me)
                m_oFrmBakupProgress.setValues(False, Me)
                m_oFrmBakupProgress.Show()
                Application.DoEvents()

                doBackup()

                Me.Cursor = Cursors.Arrow
                ' On cancel this block does nothing more and leaves the wizard as the cancel left
                ' it; otherwise the progress window is disposed, the connection dropped and the
                ' wizard closed.
                If Not m_oFrmBakupProgress.bCancel Then
                    m_oFrmBakupProgress.Dispose()
                    If objFTP IsNot Nothing Then
                        If objFTP.IsConnected() Then
                            objFTP.FTPDisconnect()
                        End If
                    End If
                    If m_bDataTransferExceeded Then
                        showDataTransferExceeded()
                    End If
                    Me.Close()
                End If

            Else

                'the welcome page: go on to the choice of what to back up
                Me.panelBackupStart.Visible = False
                Me.panelBackupWhat.Left = 0
                Me.panelBackupWhat.Top = 0
                Me.panelBackupWhat.Visible = True
                Me.btnBack.Enabled = True

            End If

        Catch ex As FtpException
            Me.Cursor = Cursors.Arrow
            ' A cancel from the progress window has already closed the connection and the wizard.
            If m_oFrmBakupProgress IsNot Nothing Then
                If m_oFrmBakupProgress.bCancel Then
                    Exit Sub
                End If
                m_oFrmBakupProgress.Dispose()
            End If
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
            ModFnWriteErrorStatmtToErrorLog(objBackupStruct.szProfileName, "Error : " & ex.Message)
            ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
            Me.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            If m_oFrmBakupProgress IsNot Nothing Then
                If m_oFrmBakupProgress.bCancel Then
                    Exit Sub
                End If
                m_oFrmBakupProgress.Dispose()
            End If
            ' Any other error is reported through frmSendError with the form and routine name, and
            ' then the backup is logged as ended.
            Dim objErrFrm As New frmSendError
            With objErrFrm
                .FormNameForBug = "frmBackupWizard"
                .SubroutineNameForBug = "btnNext_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrFrm.ShowDialog()
            ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Cancel is ignored while busy; an open connection is closed and the engine released before
    ''' the form closes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        If Me.Cursor Is Cursors.WaitCursor Then
            Exit Sub
        End If

        'disconnect the ftp connection before exiting from form
        If objFTP IsNot Nothing Then
            If (objFTP.IsConnected) Then
                objFTP.FTPClose()
                objFTP = Nothing
            End If
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Enables the select button for a selected row and sets its caption from the row's tick state;
    ''' with no selection the button is disabled.
    ''' </summary>
    Private Sub lstRemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRemote.Click

        Me.btnSelectSource.Enabled = True

        If Me.lstRemote.SelectedItems.Count = 0 Then
            Me.btnSelectSource.Enabled = False
            Exit Sub
        End If

        'check the item for text and set the caption of the select button accordingly
        If lstRemote.SelectedItems(0).StateImageIndex = 0 Then
            Me.btnSelectSource.Text = "&Select"
        ElseIf lstRemote.SelectedItems(0).StateImageIndex = 1 Then
            Me.btnSelectSource.Text = "&Deselect"
        End If

    End Sub

    Private Sub btnSelectSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSource.Click
        If Me.Cursor Is Cursors.WaitCursor Then
            Exit Sub
        End If

        If Me.lstRemote.SelectedItems.Count = 0 Then
            Me.btnSelectSource.Enabled = False
            Exit Sub
        End If

        'retrieve the caption from the select source
        If (lstRemote.SelectedItems(0).StateImageIndex = 0) And (Me.btnSelectSource.Text = "&Select" Or m_bspaceflag = True) Then
            lstRemote.SelectedItems(0).StateImageIndex = 1
            If (lstRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d")) Then
                ' A folder entry is added only once; IndexOf on the exact path keeps out
                ' duplicates.
                If (arLstItemsSelected.IndexOf(comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text) = -1) Then
                    arLstItemsSelected.Add(comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text)
                End If
            Else
                If (arLstItemsSelected.IndexOf("*" & comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text) = -1) Then
                    arLstItemsSelected.Add("*" & comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text _
                     & "*" & lstRemote.SelectedItems(0).SubItems(1).Text)
                End If
            End If
        ElseIf (lstRemote.SelectedItems(0).StateImageIndex = 1) And (Me.btnSelectSource.Text = "&Deselect" Or m_bspaceflag <> True) Then
            lstRemote.SelectedItems(0).StateImageIndex = 0
            If (lstRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d")) Then
                If (arLstItemsSelected.IndexOf(comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text) <> -1) Then
                    arLstItemsSelected.Remove(comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text)
                End If
            Else
                If (arLstItemsSelected.IndexOf("*" & comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text _
                    & "*" & lstRemote.SelectedItems(0).SubItems(1).Text) <> -1) Then
                    arLstItemsSelected.Remove("*" & comboRemote.Text & "/" & lstRemote.SelectedItems(0).Text _
                   & "*" & lstRemote.SelectedItems(0).SubItems(1).Text)
                End If
            End If
        End If

        ' The caption follows the new state, so the next click does the opposite.
        If (lstRemote.SelectedItems(0).StateImageIndex = 1) Then
            Me.btnSelectSource.Text = "&Deselect"
        ElseIf lstRemote.SelectedItems(0).StateImageIndex = 0 Then
            Me.btnSelectSource.Text = "&Select"
        End If

        Me.btnSelectSource.Enabled = True

    End Sub

    ''' <summary>
    ''' Opens the connection for objProfileRec, choosing the FTPConnect overload by the profile's
    ''' proxy type: direct, the SOCK4, SOCK4A and SOCK5 proxy types (SOCK5 with optional login), or
    ''' dial-up. Keep-alive settings from the general settings are applied first. A proxy type that
    ''' matches none of the cases makes no connect call.
    ''' </summary>
    Function ConnectToFTPServer() As Object

        Dim udtGeneralSettings As frmSettings.udtGeneralSettings 'for storing the general settings

        udtGeneralSettings = RegGetGeneralSettings()

        objFTP.SetFTPKeepAliveSettings(udtGeneralSettings.m_bEnableKeepAlive, udtGeneralSettings.m_iKeepAliveIntervalSecs, _
                       udtGeneralSettings.m_sKeepAliveCommand)

        Select Case objProfileRec.m_iProxyType
            Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                objFTP.FTPConnect(objProfileRec.m_sHostName, objProfileRec.m_sUserName, objProfileRec.m_sPassWord,
                        objProfileRec.m_iServerPort, Nothing, objProfileRec.m_bActive, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK4
                objFTP.FTPConnect(objProfileRec.m_sHostName, objProfileRec.m_sUserName,
                        objProfileRec.m_sPassWord, objProfileRec.m_sProxyName, objProfileRec.m_iServerPort, objProfileRec.m_iProxyPort, Nothing, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                objFTP.FTPConnect(True, objProfileRec.m_sHostName, objProfileRec.m_sUserName, objProfileRec.m_sPassWord, _
                    objProfileRec.m_sProxyName, objProfileRec.m_iServerPort, objProfileRec.m_iProxyPort, Nothing, False)

            Case FTPConnectionTypes.SOCKTYPE_SOCK5
                objFTP.FTPConnect(objProfileRec.m_sHostName, objProfileRec.m_sUserName, objProfileRec.m_sPassWord, _
                    objProfileRec.m_sProxyName, objProfileRec.m_bUseAunthentication, objProfileRec.m_iServerPort, _
                    objProfileRec.m_iProxyPort, objProfileRec.m_sLoginName, objProfileRec.m_sLoginPassWord, Nothing, False)
            Case FTPConnectionTypes.SOCKTYPE_DIALUP
                objFTP.FTPConnect(objProfileRec.m_sHostName, objProfileRec.m_sUserName,
                        objProfileRec.m_sPassWord, objProfileRec.m_bAutoDialUp,
                        objProfileRec.m_sDialUpConnectionName, objProfileRec.m_iServerPort, Nothing, False, False)

        End Select

    End Function

    ''' <summary>
    ''' Connects and fills the source page with the profile's remote folder. Timeouts are set before
    ''' connecting so that they hold for the connection. A failed connect or change of folder shows
    ''' a message and closes the wizard. The folder becomes the first comboRemote entry with a fresh
    ''' arLstChecked slot, and every row starts unticked.
    ''' </summary>
    Function fnRemoteFolder() As Object

        Dim iCount As Integer
        Me.lstRemote.Items.Clear()
        'set the cursor to wait cursor 
        Me.Cursor = Cursors.WaitCursor

        'this portion is to set the ftp timeout settings 
        objFTP.SetFTPTimeOut(objProfileRec.m_iOperTimeout, objProfileRec.m_iDataTimeout)

        Try
            ConnectToFTPServer()
        Catch ex As FtpException
            'set the cursor to default 
            Me.Cursor = Cursors.Arrow
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
            Debug.WriteLine("Error in fnRemoteFolder of Backup:Connection")
            Me.Close()
            Exit Function
        End Try

        'to change the remote directory
        Try
            objFTP.FTPChangeDirectory(objProfileRec.m_sRemoteFolder)
            objDir = objFTP.GetDirectoryListing("")
        Catch Ex As FtpException
            'set the cursor to default 
            Me.Cursor = Cursors.Arrow
            Debug.WriteLine("Error in fnRemote folder of backup : Change Dir")
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, Ex.Message, Me)
            Me.Close()
            Exit Function
        End Try

        Me.lblWait.Visible = False
        lstRemote.Items.Clear()
        'call function to show the didrectory listing
        showRemoteFolder(objDir, objFTP.GetFTPCurrentDirectory(), lstRemote, m_imlRemoteList, m_hashFMTblImg, False)
        'assign the image list to that of the listView
        Me.lstRemote.StateImageList = imlCheckFlags
        Me.comboRemote.Items.Clear()
        addItemToRemoteCombo(objFTP.GetFTPCurrentDirectory())
        ' Selecting the entry raises comboRemote_SelectedValueChanged, which returns at once
        ' because the wait cursor is still set.
        comboRemote.SelectedIndex = comboRemote.Items.IndexOf(objFTP.GetFTPCurrentDirectory())

        For iCount = 0 To lstRemote.Items.Count - 1
            lstRemote.Items(iCount).StateImageIndex = 0
        Next

        'set the cursor to default 
        Me.Cursor = Cursors.Arrow
    End Function

    ''' <summary>
    ''' Goes to the parent folder, but never above the profile's remote folder. The current rows'
    ''' states are saved first, so they come back when the folder is opened again. After relisting,
    ''' the row of the folder just left shows the aggregate of that folder's saved rows from
    ''' enumarateCheckedItems, and the other rows take their saved states.
    ''' </summary>
    Private Sub btnUpRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpRemote.Click
        Try
            Dim iCount, iReturn As Integer
            Dim szText As String
            If Me.Cursor Is Cursors.WaitCursor Then
                Exit Sub
            End If
            szText = comboRemote.Text
            saveCheckedState(comboRemote.Text)
            If (objFTP.GetFTPCurrentDirectory = objProfileRec.m_sRemoteFolder) Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            objFTP.SetFTPParentDirectory()
            objDir = objFTP.GetDirectoryListing("")
            Dim szCurrDir As String = objFTP.GetFTPCurrentDirectory
            addItemToRemoteCombo(szCurrDir)
            ' The wait cursor set above makes comboRemote_SelectedValueChanged return when this
            ' entry is selected.
            comboRemote.SelectedIndex = comboRemote.Items.IndexOf(szCurrDir)
            showRemoteFolder(objDir, objFTP.GetFTPCurrentDirectory(), lstRemote, m_imlRemoteList, m_hashFMTblImg, False)
            'assign the image list to that of the listView
            Me.lstRemote.StateImageList = imlCheckFlags
            ' Keeps the last path segment. Example: "/www/img" reversed is "gmi/www/"; its first
            ' "/" is at 3, and 8 - 3 = 5 gives "img".
            szText = szText.Substring(Len(szText) - StrReverse(szText).IndexOf("/"))
            For iCount = 0 To lstRemote.Items.Count - 1
                If lstRemote.Items(iCount).Text = szText Then
                    iReturn = enumarateCheckedItems(comboRemote.Text & "/" & lstRemote.Items(iCount).Text)
                    lstRemote.Items(iCount).StateImageIndex = iReturn
                Else
                    lstRemote.Items(iCount).StateImageIndex = CInt(arLstChecked(comboRemote.SelectedIndex)(iCount))
                End If
            Next

            Me.Cursor = Cursors.Arrow
        Catch ex As FtpException
            Me.Cursor = Cursors.Arrow
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
            ModFnWriteErrorStatmtToErrorLog(objBackupStruct.szProfileName, "Error : " & ex.Message)
            ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
            Me.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            Dim objErrFrm As New frmSendError
            With objErrFrm
                .FormNameForBug = "frmBackupWizard"
                .SubroutineNameForBug = "btnNext_Click"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objErrFrm.ShowDialog()
            ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a folder is picked from comboRemote. Before leaving, the rows' states are stored
    ''' in the old folder's slot. Each ticked or unticked row's state is then pushed down to every
    ''' remembered folder beneath it: ticking "img" in "/www" marks all saved rows of "/www/img" and
    ''' "/www/img/icons" as ticked, while rows in state 2 are left alone. Then the new folder is
    ''' listed and its rows take their saved states.
    ''' </summary>
    Private Sub comboRemote_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboRemote.SelectedValueChanged
        Try
            Dim iCount, intIndex As Integer
            Dim blFlag1, blBotharenotimeout As Boolean
            Dim szText As String
            If Me.Cursor Is Cursors.WaitCursor Then
                Exit Sub
            End If

            ' This also stops the event that fires when code selects the entry of the folder
            ' already open.
            If comboRemote.Text = objFTP.GetFTPCurrentDirectory Then
                Exit Sub
            End If

            If Me.Cursor Is Cursors.WaitCursor Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor

            Me.comboRemote.Enabled = False
            blFlag1 = True
            blBotharenotimeout = True
            Dim intCheckedIndex, iChld As Integer

            Dim szfolder As String = objFTP.GetFTPCurrentDirectory
            intCheckedIndex = Me.comboRemote.Items.IndexOf(szfolder)
            For iCount = 0 To lstRemote.Items.Count - 1
                arLstChecked(intCheckedIndex)(iCount) = lstRemote.Items(iCount).StateImageIndex
                'finding whether the folder has any child folder
                If (lstRemote.Items(iCount).StateImageIndex = 1) Then
                    For iChld = 0 To Me.comboRemote.Items.Count - 1
                        Dim szComboFolder As String
                        szComboFolder = CStr(comboRemote.Items(iChld))
                        'if the item is the row's folder or begins with it then it lies under the row
                        If ((szComboFolder & "/").StartsWith(szfolder & "/" & lstRemote.Items(iCount).Text & "/")) Then
                            For intIndex = 0 To arLstChecked(iChld).Count - 1
                                arLstChecked(iChld)(intIndex) = 1
                            Next
                        End If
                    Next
                ElseIf (lstRemote.Items(iCount).StateImageIndex = 0) Then
                    For iChld = 0 To Me.comboRemote.Items.Count - 1
                        Dim szComboFolder As String
                        szComboFolder = CStr(comboRemote.Items(iChld))
                        'if the item is the row's folder or begins with it then it lies under the row
                        If ((szComboFolder & "/").StartsWith(szfolder & "/" & lstRemote.Items(iCount).Text & "/")) Then
                            For intIndex = 0 To arLstChecked(iChld).Count - 1
                                arLstChecked(iChld)(intIndex) = 0
                            Next
                        End If
                    Next
                End If
            Next
            'for showing the wait text untill the ftp command terminates
            Me.lblWait.Visible = True
            objFTP.FTPChangeDirectory(comboRemote.Text)
            objDir = objFTP.GetDirectoryListing("")
            Me.lblWait.Visible = False
            showRemoteFolder(objDir, objFTP.GetFTPCurrentDirectory(), lstRemote, m_imlRemoteList, m_hashFMTblImg, False)
            'assign the image list to that of the listView
            Me.lstRemote.StateImageList = imlCheckFlags
            ' When the new folder is an ancestor of the old one, szText becomes the first segment
            ' below it on the way back down. Example: old "/www/img/icons" and new "/www" leave
            ' "img/icons", which is cut at "/" to "img"; that row then gets the aggregate of
            ' "/www/img" and the folders under it.
            If (szfolder.StartsWith(comboRemote.Text)) Then
                If comboRemote.Text.Length < szfolder.Length Then
                    szText = szfolder.Substring(Len(comboRemote.Text) + 1)
                    If szText.IndexOf("/") <> -1 Then
                        szText = szText.Substring(0, szText.IndexOf("/"))
                    End If
                End If
                intIndex = getPerticularCheckedItem(szfolder)
            End If
            For iCount = 0 To lstRemote.Items.Count - 1
                lstRemote.Items(iCount).StateImageIndex = CInt(arLstChecked(comboRemote.SelectedIndex)(iCount))
                If (lstRemote.Items(iCount).Text = szText) Then
                    intIndex = getPerticularCheckedItem(comboRemote.Text & "/" & szText)
                    lstRemote.Items(iCount).StateImageIndex = intIndex
                End If
            Next
            'set the cursor to default 
            Me.Cursor = Cursors.Arrow
            Me.comboRemote.Enabled = True

        Catch ex As FtpException
            ' FTP errors show a message but leave the wizard open with the combo re-enabled; other
            ' errors are ignored.
            Me.Cursor = Cursors.Arrow
            Me.comboRemote.Enabled = True
            Me.lblWait.Visible = False
            ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
            Exit Sub
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            Me.comboRemote.Enabled = True
            Me.lblWait.Visible = False
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a folder path to comboRemote only once and gives it a fresh arLstChecked slot, with one
    ''' 0 for each row present in lstRemote at the time of the call.
    ''' </summary>
    Private Sub addItemToRemoteCombo(ByVal szPath As String)
        Dim iCount As Integer
        For iCount = 0 To Me.comboRemote.Items.Count - 1
            If Me.comboRemote.Items(iCount) = szPath Then
                Exit Sub
            End If
        Next
        Me.comboRemote.Items.Add(szPath)
        ' ReDim Preserve keeps the existing slots; with an upper bound equal to the count, index
        ' Count-1 is the new folder's slot.
        ReDim Preserve arLstChecked(comboRemote.Items.Count)
        arLstChecked(comboRemote.Items.Count - 1) = New ArrayList
        For iCount = 0 To lstRemote.Items.Count - 1
            arLstChecked(comboRemote.Items.Count - 1).Add(0)
        Next
    End Sub

    ''' <summary>
    ''' Opens the double-clicked folder; a file does nothing, because checkfordir returns -1 for it.
    ''' </summary>
    Private Sub lstRemote_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRemote.DoubleClick

        If Me.lstRemote.SelectedItems Is Nothing Then
        End If

        'this function is called to show the underneath directory
        Dim iCount As Integer
        Dim item As ListViewItem

        If Me.lstRemote.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        item = Me.lstRemote.SelectedItems.Item(0)
        Dim iRetVal As Integer = checkfordir(item.Text)
        If iRetVal <> -1 Then
            Dim szTemp As String
            Try
                szTemp = objFTP.GetFTPCurrentDirectory
                Me.comboRemote.SelectedIndex = Me.comboRemote.Items.IndexOf(comboRemote.Text)
                ' The current rows' states are saved before the list is cleared.
                saveCheckedState(comboRemote.Text)
                Me.lblWait.Visible = True
                'to store the selected item 
                Dim szText As String
                szText = lstRemote.SelectedItems(0).Text
                lstRemote.Items.Clear()
                ' Changes into the name relative to the current folder.
                objFTP.FTPChangeDirectory(szText)
                objDir = objFTP.GetDirectoryListing("")
            Catch ex As FtpException
                Me.Cursor = Cursors.Arrow
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.AFM_CONNECT_FAILED, ex.Message, Me)
                ModFnWriteErrorStatmtToErrorLog(objBackupStruct.szProfileName, ex.Message)
                ' For this one error number the method returns at once and leaves the list
                ' cleared; for any other error it goes back to the folder it came from and shows
                ' it again.
                If ex.m_nNumber = -2147220367 Then
                    Exit Sub
                Else
                    objFTP.FTPChangeDirectory(szTemp)
                    objDir = objFTP.GetDirectoryListing("")
                    showRemoteFolder(objDir, objFTP.GetFTPCurrentDirectory(), lstRemote, m_imlRemoteList, m_hashFMTblImg, False)
                    'assign the image list to that of the listView
                    Me.lstRemote.StateImageList = imlCheckFlags
                    Me.lblWait.Visible = False
                End If
                Exit Sub
            End Try
            Me.lblWait.Visible = False
            showRemoteFolder(objDir, objFTP.GetFTPCurrentDirectory(), lstRemote, m_imlRemoteList, m_hashFMTblImg, False)
            'assign the image list to that of the listView
            Me.lstRemote.StateImageList = imlCheckFlags
            addItemToRemoteCombo(objFTP.GetFTPCurrentDirectory())
            comboRemote.SelectedIndex = comboRemote.Items.IndexOf(objFTP.GetFTPCurrentDirectory())
            ' The opened folder's rows inherit the state its row had in the parent: all ticked,
            ' all unticked, or, for any other state, each row as set by showStates.
            For iCount = 0 To lstRemote.Items.Count - 1
                If (item.StateImageIndex = 1) Then
                    lstRemote.Items(iCount).StateImageIndex = 1
                ElseIf (item.StateImageIndex = 0) Then
                    lstRemote.Items(iCount).StateImageIndex = 0
                Else
                    showStates(comboRemote.Text)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Searches the current listing, indexed from 1, for the name and returns its position only
    ''' when it is a folder; a file or a name not found gives -1.
    ''' </summary>
    Private Function checkfordir(ByVal szPath As String) As Integer
        Dim iCount As Integer
        For iCount = 1 To objDir.Count()
            If objDir.Item(iCount).m_sFileName = szPath Then
                If objDir.Item(iCount).m_bDirectory = True Then
                    Return iCount
                Else
                    Return -1
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Ticks or unticks the row under the mouse when the release is at an X of 17 or less; other
    ''' releases only reset mousecount. The row is found by scanning from TopItem for the item whose
    ''' bounds contain the point.
    ''' </summary>
    Private Sub lstRemote_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstRemote.MouseUp

        If mousecount <> 1 Then
            Exit Sub
        End If

        Dim intIndex, intIndexOfItem As Integer
        Dim litem As ListViewItem
        Dim szTemp As String

        Try
            'to find the location of the x and y-coordinate of mouse click 
            litem = lstRemote.TopItem
            If e.X > 17 Then
                mousecount = 0
                Exit Sub
            End If

            ''for control containing checks 
            For intIndex = lstRemote.TopItem.Index To lstRemote.Items.Count() - 1

                litem = lstRemote.Items(intIndex)

                'if the bounds of the current item are greater than the x and y co-ordinates of the mouse click
                If litem.Bounds.Left <= e.X And litem.Bounds.Top <= e.Y Then
                    'if the right most point of the list view item is to the right of x and find out at which y location is the point clicked
                    If litem.Bounds.Right >= e.X And litem.Bounds.Bottom >= e.Y Then
                        'check the item state index 
                        If litem.StateImageIndex = 0 Then
                            litem.StateImageIndex = 1
                            If (litem.SubItems(4).Text.StartsWith("d")) Then
                                intIndexOfItem = 0
                                While intIndexOfItem <= arLstItemsSelected.Count - 1
                                    szTemp = CStr(arLstItemsSelected(intIndexOfItem))
                                    If ((szTemp & "/").StartsWith(comboRemote.Text & "/" & litem.Text & "/")) Then
                                        arLstItemsSelected.RemoveAt(intIndexOfItem)
                                        ' After RemoveAt the next entry has moved into this index,
                                        ' so the index is stepped back before the common
                                        ' increment.
                                        intIndexOfItem -= 1
                                    ElseIf (szTemp.StartsWith("*" & comboRemote.Text & _
                                            "/" & litem.Text & "/")) Then
                                        arLstItemsSelected.RemoveAt(intIndexOfItem)
                                        intIndexOfItem -= 1
                                    End If
                                    intIndexOfItem += 1
                                End While
                                arLstItemsSelected.Add(comboRemote.Text & "/" & litem.Text)
                            Else
                                arLstItemsSelected.Add("*" & comboRemote.Text & "/" & litem.Text _
                                & "*" & litem.SubItems(1).Text)
                            End If

                        ElseIf litem.StateImageIndex = 1 Then

                            ' Unticking a folder removes its own entry and every entry under it.
                            litem.StateImageIndex = 0
                            If (litem.SubItems(4).Text.StartsWith("d")) Then
                                arLstItemsSelected.Remove(comboRemote.Text & "/" & litem.Text)
                                intIndexOfItem = 0
                                While intIndexOfItem <= arLstItemsSelected.Count - 1
                                    szTemp = CStr(arLstItemsSelected(intIndexOfItem))
                                    If ((szTemp & "/").StartsWith(comboRemote.Text & "/" & litem.Text & "/")) Then
                                        arLstItemsSelected.RemoveAt(intIndexOfItem)
                                        intIndexOfItem -= 1
                                    ElseIf (szTemp.StartsWith("*" & comboRemote.Text & _
                                            "/" & litem.Text & "/")) Then
                                        arLstItemsSelected.RemoveAt(intIndexOfItem)
                                        intIndexOfItem -= 1
                                    End If
                                    intIndexOfItem += 1
                                End While
                            Else
                                arLstItemsSelected.Remove("*" & comboRemote.Text & "/" & litem.Text _
                                & "*" & litem.SubItems(1).Text)
                            End If

                        End If

                        ' The hit row is selected so that the select button caption set below
                        ' follows it.
                        litem.Selected = True
                        Exit For
                    End If
                End If

            Next intIndex

            ''Gets the count of selected items; if count is zero then exit function
            If Me.lstRemote.SelectedItems.Count = 0 Then
                Exit Sub
            End If


            If (lstRemote.SelectedItems(0).StateImageIndex = 0) Then
                Me.btnSelectSource.Text = "&Select"

            ElseIf lstRemote.SelectedItems(0).StateImageIndex = 1 Then
                Me.btnSelectSource.Text = "&Deselect"
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
        End Try
        mousecount = 0
    End Sub

    ''' <summary>
    ''' Ticks every row of the open folder and adds each entry once. It changes neither the saved
    ''' states of other folders nor entries already chosen under these folders. Errors are ignored.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            Dim iCount As Integer
            If Me.Cursor Is Cursors.WaitCursor Then
                Exit Sub
            End If
            For iCount = 0 To lstRemote.Items.Count - 1

                lstRemote.Items(iCount).StateImageIndex = 1
                If lstRemote.Items(iCount).SubItems(4).Text.StartsWith("d") Then
                    If arLstItemsSelected.IndexOf(comboRemote.Text & "/" & lstRemote.Items(iCount).Text) = -1 Then
                        arLstItemsSelected.Add(comboRemote.Text & "/" & lstRemote.Items(iCount).Text)
                    End If
                Else
                    If arLstItemsSelected.IndexOf("*" & comboRemote.Text & "/" & lstRemote.Items(iCount).Text _
                        & "*" & lstRemote.Items(iCount).SubItems(1).Text) = -1 Then
                        arLstItemsSelected.Add("*" & comboRemote.Text & "/" & lstRemote.Items(iCount).Text _
                                & "*" & lstRemote.Items(iCount).SubItems(1).Text)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the rows' states into the slot of the selected combo entry and does nothing before
    ''' any entry is selected. The slot must hold at least as many entries as there are rows.
    ''' </summary>
    Private Function saveCheckedState(ByVal comboText As String)

        Dim iCount As Integer
        'Check need to push data.
        If comboRemote.SelectedIndex = -1 Then
            Exit Function
        End If

        For iCount = 0 To lstRemote.Items.Count - 1
            arLstChecked(comboRemote.SelectedIndex)(iCount) = lstRemote.Items(iCount).StateImageIndex
        Next
    End Function

    ''' <summary>
    ''' For each row, uses the aggregate state of the folder of that name when it is a remembered
    ''' folder; otherwise it uses the state saved for that row in the selected entry's slot.
    ''' </summary>
    Private Function showStates(ByVal comboText As String)

        Dim intIndex, iCount As Integer
        For iCount = 0 To lstRemote.Items.Count - 1
            intIndex = NewgetPerticularCheckedItem(comboText & "/" & lstRemote.Items(iCount).Text)
            If intIndex = -1 Then
                lstRemote.Items(iCount).StateImageIndex = CInt(arLstChecked(comboRemote.SelectedIndex)(iCount))
            Else
                lstRemote.Items(iCount).StateImageIndex = intIndex
            End If
        Next
    End Function


    ''' <summary>
    ''' Sums up the saved row states of the folder whose combo entry equals szPath. The result is 1
    ''' when there is no 0 and at least one 1 or 2, 0 when there are only 0s, and 2 when 0s are
    ''' mixed with 1s or 2s: [1,1,0] gives 2 and [1,2] gives 1. An unknown path or an empty slot
    ''' gives 0.
    ''' </summary>
    Private Function enumarateCheckedItems(ByVal szPath As String) As Integer

        Dim blUnCheck, blChecked, blStateChecked As Boolean
        Dim i, j As Integer
        blUnCheck = True
        blChecked = True
        For i = 0 To comboRemote.Items.Count - 1
            If comboRemote.Items(i) = szPath Then
                For j = 0 To arLstChecked(i).Count - 1
                    If arLstChecked(i)(j) = 0 Then
                        blUnCheck = False
                    ElseIf arLstChecked(i)(j) = 1 Then
                        blChecked = False
                    ElseIf arLstChecked(i)(j) = 2 Then
                        blChecked = False
                    End If
                Next j
                If blUnCheck = True And blChecked = False Then
                    Return 1
                ElseIf blChecked = True And blUnCheck = False Then
                    Return 0
                ElseIf blChecked = False And blUnCheck = False Then
                    Return 2
                End If
            End If
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Works like enumarateCheckedItems but over every combo entry whose text begins with szPath,
    ''' so the saved rows of folders below it count too. It returns -1 when szPath itself is not a
    ''' combo entry; the first loop leaves i equal to the count only when no entry matched.
    ''' </summary>
    Private Function getPerticularCheckedItem(ByVal szPath As String) As Integer
        Dim blUnCheck, blChecked, blStateChecked As Boolean
        Dim i, j As Integer
        blUnCheck = True
        blChecked = True
        For i = 0 To comboRemote.Items.Count - 1
            If comboRemote.Items(i) = szPath Then
                Exit For
            End If
        Next
        If (i = comboRemote.Items.Count) Then
            Return -1
        End If
        For i = 0 To comboRemote.Items.Count - 1
            If comboRemote.Items(i).StartsWith(szPath) Then
                For j = 0 To arLstChecked(i).Count - 1
                    If arLstChecked(i)(j) = 0 Then
                        blUnCheck = False
                    ElseIf arLstChecked(i)(j) = 1 Then
                        blChecked = False
                    ElseIf arLstChecked(i)(j) = 2 Then
                        blChecked = False
                    End If
                Next j
            End If
        Next i

        If blUnCheck = True And blChecked = False Then
            Return 1
        ElseIf blChecked = True And blUnCheck = False Then
            Return 0
        ElseIf blChecked = False And blUnCheck = False Then
            Return 2
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same computation as getPerticularCheckedItem; showStates uses this one.
    ''' </summary>
    Private Function NewgetPerticularCheckedItem(ByVal szPath As String) As Integer
        Dim blUnCheck, blChecked, blStateChecked As Boolean
        Dim i, j As Integer
        blUnCheck = True
        blChecked = True
        For i = 0 To comboRemote.Items.Count - 1
            If comboRemote.Items(i) = szPath Then
                Exit For
            End If
        Next
        If (i = comboRemote.Items.Count) Then
            Return -1
        End If
        For i = 0 To comboRemote.Items.Count - 1
            If comboRemote.Items(i).StartsWith(szPath) Then
                For j = 0 To arLstChecked(i).Count - 1
                    If arLstChecked(i)(j) = 0 Then
                        blUnCheck = False
                    ElseIf arLstChecked(i)(j) = 1 Then
                        blChecked = False
                    ElseIf arLstChecked(i)(j) = 2 Then
                        blChecked = False
                    End If
                Next j
            End If
        Next i

        If blUnCheck = True And blChecked = False Then
            Return 1
        ElseIf blChecked = True And blUnCheck = False Then
            Return 0
        ElseIf blChecked = False And blUnCheck = False Then
            Return 2
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Drops the engine reference on close without disconnecting; btnCancel_Click and the Finish
    ''' path disconnect before they close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'release the ftp object before exiting from form
        objFTP = Nothing
    End Sub

    ''' <summary>
    ''' Picks the destination: a local folder dialog, or frmRemoteFolder, which lists the profile's
    ''' server, for a remote path. Either result goes into txtDestination, which Next then checks.
    ''' </summary>
    Private Sub btnBrowseDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDest.Click

        If Me.optLocally.Checked Then

            Dim bf As CP.Windows.Forms.BrowseFlags = CP.Windows.Forms.BrowseFlags.NewDialogStyle
            bf = bf Or CP.Windows.Forms.BrowseFlags.AddUsageHint
            Me.folderBrowser.BrowseFlags = bf

            ' Choose to show the status text.
            bf = CP.Windows.Forms.BrowseFlags.ShowStatusText

            If (folderBrowser.ShowDialog(Me)) Then
                txtDestination.Text = folderBrowser.FolderPath
            End If

        ElseIf Me.optRemotely.Checked Then

            Dim oFrmremoteFolder As New frmRemoteFolder(objProfileRec)
            If oFrmremoteFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtDestination.Text = oFrmremoteFolder.m_sProfileRemoteFolder
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rejects, as they are typed, the characters \ / : * ? " &lt; &gt; | that Windows does not
    ''' allow in file names, plus ' and #, since the label becomes a folder name under the
    ''' destination.
    ''' </summary>
    Private Sub txtIdentifier_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIdentifier.KeyPress

        If CStr(e.KeyChar) = "'" Or CStr(e.KeyChar) = "#" Or CStr(e.KeyChar) = "/" _
            Or CStr(e.KeyChar) = "\" Or CStr(e.KeyChar) = ":" Or CStr(e.KeyChar) = "<" _
            Or CStr(e.KeyChar) = ">" Or CStr(e.KeyChar) = "?" Or CStr(e.KeyChar) = "*" _
            Or (Asc(e.KeyChar) = 34) Or CStr(e.KeyChar) = "|" Then
            'if any invalid character is encountered while enrty then dont show it in the textBox
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Copies each entry of arLstItemsSelected from the server into destination\label and stops
    ''' when the progress window is cancelled. Files are downloaded directly, and folders go through
    ''' downloadBackupDirectory. Outside the scheduler, each entry is then rewritten to where it was
    ''' stored, so the list can serve as the record's file list.
    ''' </summary>
    Private Function downloadBackupItems()

        'this function actually receives the backup items from ftp 
        'first variable is to set the loop untill the array list count
        Dim iCount As Integer
        'this varilable is to store the size of each file and passing it to backup ftp function 
        Dim lReqSize As Long
        'buz for holding the string from the array list
        Dim szTempList As String
        'variable for holding the path in which the file needs to be dowloaded
        Dim szTempPath As String

        Try

            ' A remote backup is first copied under the application's startup folder.
            If Not (objBackupStruct.bRemoteBackup) Then
                szTempLocalDestination = txtDestination.Text
                If szTempLocalDestination.EndsWith("\") Then
                    szTempLocalDestination = szTempLocalDestination.Substring(0, szTempLocalDestination.Length - 1)
                End If
            Else
                szTempLocalDestination = Application.StartupPath
            End If

            ' A folder left by an earlier backup with the same label is deleted with its contents,
            ' so each backup starts empty.
            If Directory.Exists(szTempLocalDestination & "\" & objBackupStruct.szBackupLabel) Then
                Directory.Delete(szTempLocalDestination & "\" & objBackupStruct.szBackupLabel, True)
                Directory.CreateDirectory(szTempLocalDestination & "\" & objBackupStruct.szBackupLabel)
            Else
                Directory.CreateDirectory(szTempLocalDestination & "\" & objBackupStruct.szBackupLabel)
            End If

            If (arLstItemsSelected.Count >= 100 And Not (gRegStatus = registration.Registered)) And 0 Then
                m_bDataTransferExceeded = True
                removeExceededBackupItems()
            End If

            ' The progress bar shows the share of items started: with 3 items it shows 33, 67 and
            ' 100, since CInt rounds 33.3 and 66.7.
            For iCount = 0 To arLstItemsSelected.Count - 1
                'here we loop thro he array list and check whether the selected item is file 
                'this portion is to check for the cancelation of the process 
                If (m_oFrmBakupProgress.bCancel) Then
                    Exit For
                End If
                'set the progress in the progress bar
                m_oFrmBakupProgress.ProgressBar1.Value = CInt(((iCount + 1) * 100) / arLstItemsSelected.Count)

                'if the item is a file then download the file
                'check the first charatcter of the string if it "*" then the item is a file
                szTempList = CStr(arLstItemsSelected(iCount))
                If (szTempList.StartsWith("*")) Then
                    szTempList = szTempList.Substring(1)
                    lReqSize = CLng(Val(szTempList.Substring(szTempList.IndexOf("*") + 1)))
                    'to retrieve the source file path 
                    szTempList = szTempList.Substring(0, szTempList.IndexOf("*"))
                    'to filter out the file name and 
                    'write the complete path of the destination 
                    If objProfileRec.m_sRemoteFolder <> "/" Then
                        ' The profile's remote folder and the "/" after it are cut off, and the
                        ' rest is placed under destination\label. With remote folder "/www",
                        ' destination "C:\Bak" and label "L", "/www/img/a.png" becomes
                        ' "C:\Bak\L\img/a.png", and then "C:\Bak\L\img\a.png" below. With remote
                        ' folder "/" only the leading "/" is cut.
                        szTempPath = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder) + 1)
                    Else
                        szTempPath = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder))
                    End If
                    'replace all the forward slashes with the backslash
                    szTempPath = szTempPath.Replace("/", "\")
                    ' A path that would resolve outside destination\label is skipped.
                    If Not IsInsideBackupFolder(szTempPath) Then
                        Continue For
                    End If
                    ' Missing parent folders are created before the download.
                    If Directory.Exists(szTempPath.Substring(0, szTempPath.LastIndexOf("\"))) = False Then
                        Directory.CreateDirectory(szTempPath.Substring(0, szTempPath.LastIndexOf("\")))
                    End If
                    m_oFrmBakupProgress.Label1.Text = "Downloading File : " & szTempList
                    Application.DoEvents()
                    objFTP.FileDownLoad(szTempList, szTempPath, lReqSize, True, modFTPDecl.FTPTransferType.FTP_TRANSFER_TYPE_UNKNOWN, #1/1/1857 1:01:00 AM#)

                    If (m_bFromScheduler = False) Then
                        If (objBackupStruct.bRemoteBackup = False) Then
                            arLstItemsSelected(iCount) = "*" & szTempPath & "*" & CStr(lReqSize)
                        ElseIf (objBackupStruct.bRemoteBackup = True) Then
                            If objProfileRec.m_sRemoteFolder <> "/" Then
                                arLstItemsSelected(iCount) = "*" & txtDestination.Text & "/" & objBackupStruct.szBackupLabel _
                                    & "/" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder) + 1) _
                                    & "*" & CStr(lReqSize)
                            Else
                                arLstItemsSelected(iCount) = "*" & txtDestination.Text & "/" & objBackupStruct.szBackupLabel _
                                       & "/" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder)) _
                                       & "*" & CStr(lReqSize)
                            End If

                        End If
                    End If

                Else
                    'if the item is a directory then call the fuinction to download the directory 
                    m_oFrmBakupProgress.Label1.Text = "Downloading Folder : " & szTempList
                    ' Folder entries are rewritten the same way, without the stars.
                    downloadBackupDirectory(szTempList)
                    If (m_bFromScheduler = False) Then
                        If (objBackupStruct.bRemoteBackup = False) Then
                            If objProfileRec.m_sRemoteFolder <> "/" Then
                                arLstItemsSelected(iCount) = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder) + 1)
                            Else
                                arLstItemsSelected(iCount) = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder))
                            End If
                        ElseIf (objBackupStruct.bRemoteBackup = True) Then
                            If objProfileRec.m_sRemoteFolder <> "/" Then
                                arLstItemsSelected(iCount) = txtDestination.Text & "/" & objBackupStruct.szBackupLabel _
                                    & "/" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder) + 1)
                            Else
                                arLstItemsSelected(iCount) = txtDestination.Text & "/" & objBackupStruct.szBackupLabel _
                                       & "/" & szTempList.Substring(Len(objProfileRec.m_sRemoteFolder))
                            End If

                        End If
                    End If
                End If

            Next

        Catch ex As FtpException
            ' FTP errors pass up unchanged, while other errors close the progress window first;
            ' both reach doBackup's caller.
            Me.Cursor = Cursors.Arrow
            Debug.WriteLine("Error at download backup items")
            Throw ex
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            m_oFrmBakupProgress.Close()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Copies one remote folder recursively into the matching folder under destination\label,
    ''' skipping "." and "..", and stops when the progress window is cancelled. objDir is shared, so
    ''' a child call overwrites the listing its caller is walking. Before returning, each call
    ''' therefore lists its parent folder again, which is the folder its caller is walking, so the
    ''' caller's loop goes on over a fresh copy of its own listing.
    ''' </summary>
    Private Function downloadBackupDirectory(ByVal szDirName As String)

        'function will download the directories from the specified folder 
        'this is done by doing refresh for every directory open that is assured of thr file count .there should not be a "." or ".." 
        Dim iCount As Integer
        Dim lReqSize As Long
        Dim szDestn As String
        Dim szSource As String
        Dim szLDestination As String
        Dim szParentDir As String

        'this will filter out the file name from the path and also will create a folder in the remote destination with the same name
        If objProfileRec.m_sRemoteFolder <> "/" Then
            ' Uses the same mapping as downloadBackupItems: "/www/img" under remote folder "/www"
            ' becomes destination\label\img.
            szLDestination = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szDirName.Substring(Len(objProfileRec.m_sRemoteFolder) + 1)
        Else
            szLDestination = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szDirName.Substring(Len(objProfileRec.m_sRemoteFolder))
        End If

        If Not IsInsideBackupFolder(szLDestination) Then
            Exit Function
        End If

        If Directory.Exists(szLDestination) = False Then
            Directory.CreateDirectory(szLDestination)
        End If

        Application.DoEvents()
        'this portion is used to calculate the number of files maintaining the same structure 
        Try

            ' Exit Try skips the rest of the block, ending the call without listing the parent
            ' again.
            If (m_oFrmBakupProgress.bCancel) Then
                Exit Try
            End If
            objDir = objFTP.GetDirectoryListing(szDirName)
            For iCount = 1 To objDir.Count
                If (m_oFrmBakupProgress.bCancel) Then
                    Exit Try
                End If
                If (objDir.Item(iCount).m_sFileName <> ".") And (objDir.Item(iCount).m_sFileName <> "..") Then
                    If (objDir.Item(iCount).m_bDirectory) Then
                        ' Subfolders are copied depth first, before the next entry of this folder.
                        downloadBackupDirectory(objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName)
                    Else
                        If Not objDir.Item(iCount).m_bDirectory Then
                            Application.DoEvents()
                            lReqSize = objDir.Item(iCount).m_lSize
                            szSource = objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName
                            'this will filter out the file name from the path
                            If objProfileRec.m_sRemoteFolder <> "/" Then
                                szDestn = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szSource.Substring(Len(objProfileRec.m_sRemoteFolder) + 1)
                            Else
                                szDestn = szTempLocalDestination & "\" & objBackupStruct.szBackupLabel & "\" & szSource.Substring(Len(objProfileRec.m_sRemoteFolder))
                            End If
                            ' Forward slashes become backslashes for the local path.
                            szDestn = szDestn.Replace("/", "\")
                            If Not IsInsideBackupFolder(szDestn) Then
                                Continue For
                            End If
                            objFTP.FileDownLoad(szSource, szDestn, lReqSize, True, modFTPDecl.FTPTransferType.FTP_TRANSFER_TYPE_UNKNOWN, #1/1/1857 1:01:00 AM#)
                            Debug.WriteLine("File downloaded : " & szSource)
                        End If
                    End If
                End If
            Next iCount
            ' The profile's remote folder is the top of the backup, so no listing above it is
            ' made.
            If szDirName = objProfileRec.m_sRemoteFolder Then
                Exit Try
            End If
            ' Example: "/www/img/icons" gives the parent "/www/img".
            szParentDir = szDirName.Substring(0, szDirName.LastIndexOf("/"))

            If (m_oFrmBakupProgress.bCancel) Then
                Exit Try
            End If
            objDir = objFTP.GetDirectoryListing(szParentDir)
        Catch ex As FtpException
            Me.Cursor = Cursors.Arrow
            Debug.WriteLine("Error occured at downloadBackup Directory : FTP error " & ex.Message)
            Throw ex
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            m_oFrmBakupProgress.Close()
            Debug.WriteLine("Error occured at downloadBackup Directory: not a FTP error : " & ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Turns the path and the backup folder into full paths, which resolves ".." parts. The path is
    ''' accepted only when it is the backup folder or lies below it, ignoring case. The base gets
    ''' one trailing separator, so a sibling such as "C:\Bak\L2" does not pass for "C:\Bak\L".
    ''' Example: "C:\Bak\L\..\x.txt" becomes "C:\Bak\x.txt" and is refused.
    ''' </summary>
    Private Function IsInsideBackupFolder(ByVal szPath As String) As Boolean
        'checks that a local path resolves to a location within the backup folder
        Dim szBase As String = Path.GetFullPath(szTempLocalDestination & "\" & objBackupStruct.szBackupLabel)
        szBase = szBase.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim szFull As String = Path.GetFullPath(szPath)
        Return szFull.StartsWith(szBase, StringComparison.OrdinalIgnoreCase) _
            OrElse (szFull & Path.DirectorySeparatorChar).Equals(szBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Connects and changes to the profile's remote folder for doBackup. Unlike fnRemoteFolder it
    ''' shows nothing and lets FtpException pass to the caller.
    ''' </summary>
    Private Function connectToFTPSite()
        'this function is used to return an error code for all the functions written inside
        'function to connect to the ftp server 
        Try
            Application.DoEvents()
            'this portion is to set the ftp timeout settings 
            objFTP.SetFTPTimeOut(objProfileRec.m_iOperTimeout, objProfileRec.m_iDataTimeout)
            ConnectToFTPServer()

        Catch ex As FtpException
            Debug.WriteLine("Error in fnRemoteFolder of Backup:Connection")
            Throw ex
        End Try

        'to change the remote directory
        Try
            objFTP.FTPChangeDirectory(objProfileRec.m_sRemoteFolder)
            objDir = objFTP.GetDirectoryListing("")
        Catch Ex As FtpException
            Debug.WriteLine("Error in fnRemote folder of backup : Change Dir")
            Throw Ex
        End Try

    End Function

    ''' <summary>
    ''' The backup itself, for Finish and for the scheduler: connects when needed, lists the
    ''' profile's remote folder for a whole-site backup, downloads the items into
    ''' destination\label and writes the record. A scheduled run keeps the stored names and writes
    ''' a record only for the new label that getBackupInformation gave it.
    ''' </summary>
    Private Sub doBackup()
        Dim iCount As Integer

        ' Both the cancelled return and the normal end of doBackup write the matching end entry.
        ModFnWriteStartStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
        ' A specific-items backup is usually still connected from the source page; a whole-site or
        ' scheduled backup connects here.
        If Not objFTP.IsConnected() Then
            connectToFTPSite()
        End If

        ' A whole-site backup takes every entry of the profile's remote folder.
        If Not m_bFromScheduler And Me.optWholeSite.Checked Then
            ' The whole-site list is rebuilt from the server at Finish, in the same entry form the
            ' source page uses.
            arLstItemsSelected.Clear()
            objDir = objFTP.GetDirectoryListing(objProfileRec.m_sRemoteFolder)
            For iCount = 1 To objDir.Count
                If (objDir.Item(iCount).m_sFileName <> ".") And (objDir.Item(iCount).m_sFileName <> "..") Then
                    If objDir.Item(iCount).m_bDirectory Then
                        arLstItemsSelected.Add(objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName)
                    Else
                        arLstItemsSelected.Add("*" & objDir.Item(iCount).m_sParentDir & "/" & objDir.Item(iCount).m_sFileName _
                            & "*" & CStr(objDir.Item(iCount).m_lSize))
                    End If
                End If
            Next
        End If

        downloadBackupItems()

        ' A cancelled backup writes no record and leaves m_bCompleted False.
        If m_oFrmBakupProgress.bCancel Then
            ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
            Exit Sub
        End If

        objBackupStruct.szDate = Now.ToString()
        objBackupStruct.szStatus = "Completed"
        ' The record lists the stored items (see downloadBackupItems).
        objBackupStruct.bFolder = True
        ' A scheduled run keeps the destination and item list from the stored record, so the
        ' record it writes keeps the stored names.
        If Not m_bFromScheduler Then
            If objBackupStruct.bRemoteBackup Then
                objBackupStruct.szDestination = txtDestination.Text
            Else
                objBackupStruct.szDestination = szTempLocalDestination
            End If
            objBackupStruct.infoFiles.iNoOfFiles = arLstItemsSelected.Count
            objBackupStruct.infoFiles.arLstFileNames = arLstItemsSelected
        End If
        If Not m_bFromScheduler Or objBackupStruct.overwriteflag Then
            Dim objBackupFile As New clsBackupFileHandling
            objBackupFile.writeBackupRecord(objBackupStruct)
            objBackupFile.closeBackupFile()
        End If

        m_bCompleted = True
        ModFnWriteEndStatmtToErrorLog(objBackupStruct.szProfileName, Operations.OPER_BACKUP)
    End Sub

    ''' <summary>
    ''' Runs the backup stored under szLabel again with no questions (cThreading.CallBackup, on the
    ''' scheduler's thread; the form is never shown). The stored names give the remote items back:
    ''' the destination and label part is cut off and the rest hangs under the profile's remote
    ''' folder. When the record asks for a new folder for every backup, getBackupInformation gives
    ''' a label with the date and time added and a record is written for it; otherwise the folder
    ''' of the label is replaced. Errors go to the caller.
    ''' </summary>
    Public Sub invokeBackupFromScheduler(ByVal szLabel As String)
        Dim objBackupFile As New clsBackupFileHandling
        Dim iCount As Integer
        Dim szName As String
        Dim szSize As String
        Dim szRelative As String
        Dim bFile As Boolean

        ' Set before anything else, so that doBackup and downloadBackupItems take their scheduler
        ' branches.
        m_bFromScheduler = True
        ' m_iBackupRestoreFlag is set only for the duration of the getBackupInformation call.
        m_iBackupRestoreFlag = 1
        objBackupStruct = objBackupFile.getBackupInformation(szLabel)
        m_iBackupRestoreFlag = -1
        objBackupFile.closeBackupFile()
        ' A record without a label is taken as not found and stops the run before any connection
        ' is made.
        If objBackupStruct.szBackupLabel Is Nothing Then
            Throw New Exception("No backup named " & szLabel)
        End If

        objProfileRec = ProfileRead(objBackupStruct.szProfileName)
        txtDestination.Text = objBackupStruct.szDestination

        arLstItemsSelected.Clear()
        ' Each stored name is turned back into a remote path in the form the download code
        ' expects, and file entries keep their size.
        For iCount = 0 To objBackupStruct.infoFiles.iNoOfFiles - 1
            szName = CStr(objBackupStruct.infoFiles.arLstFileNames.Item(iCount))
            bFile = szName.StartsWith("*")
            If bFile Then
                szName = szName.Substring(1)
                szSize = szName.Substring(szName.IndexOf("*") + 1)
                szName = szName.Substring(0, szName.IndexOf("*"))
            End If
            ' Example: destination "C:\Bak", label "L" and "C:\Bak\L\img\a.png" give "img/a.png",
            ' and remote folder "/www" makes it "/www/img/a.png".
            szRelative = szName.Substring(Len(objBackupStruct.szDestination) + Len(objBackupStruct.szBackupLabel) + 2).Replace("\", "/")
            If objProfileRec.m_sRemoteFolder <> "/" Then
                szName = objProfileRec.m_sRemoteFolder & "/" & szRelative
            Else
                szName = "/" & szRelative
            End If
            If bFile Then
                arLstItemsSelected.Add("*" & szName & "*" & szSize)
            Else
                arLstItemsSelected.Add(szName)
            End If
        Next

        ' The progress window is made without an owner and shown through showFromTaskScheduler;
        ' its bCancel flag is polled as in a wizard run.
        m_oFrmBakupProgress = New frmBackupProgress
        m_oFrmBakupProgress.showFromTaskScheduler()
        m_oFrmBakupProgress.setValues(False, Me)
        ' The connection is closed whether or not the backup threw, and the exception still
        ' reaches the caller.
        Try
            doBackup()
        Finally
            If objFTP IsNot Nothing Then
                If objFTP.IsConnected() Then
                    objFTP.FTPDisconnect()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears every tick: the open rows, the chosen list and all saved states. The Nothing test
    ''' skips the spare slot that ReDim Preserve leaves at the end of arLstChecked.
    ''' </summary>
    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click

        If Me.Cursor Is Cursors.WaitCursor Then
            Exit Sub
        End If

        'to deselect all items in the remote folder 
        Dim intCount1, intCount2 As Integer

        'removing the check for large nubers of items
        For intCount1 = 0 To lstRemote.Items.Count - 1
            lstRemote.Items(intCount1).StateImageIndex = 0
        Next
        'clear the Items array 
        arLstItemsSelected.Clear()
        For intCount1 = 0 To arLstChecked.Length - 1
            If Not arLstChecked(intCount1) Is Nothing Then
                For intCount2 = 0 To arLstChecked(intCount1).Count - 1
                    'all items stored should be set to be Unchecked 
                    arLstChecked(intCount1)(intCount2) = 0
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Keyboard form of the list actions: Backspace goes up, Enter opens a folder, Up and Down
    ''' refresh the select button, and Space toggles the selected row.
    ''' </summary>
    Private Sub lstRemote_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstRemote.KeyUp
        'perform the same function as do mouse click
        'if enter key is pressed and the selected item is a directories then the dbl-click function is called
        'if backspace is pressed then the remote up button functions are performed
        If e.KeyCode = Keys.Back Then
            btnUpRemote_Click(btnUpRemote, New System.EventArgs)
        ElseIf e.KeyCode = Keys.Enter Then
            'if the item is a directory then perform the task of change directory
            'if it is a file then nothing is to be done
            Call lstRemote_DoubleClick(lstRemote, New System.EventArgs)
        ElseIf (e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up) Then
            ''Gets the count of selected items; if count is zero then exit function
            If Me.lstRemote.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ' State 2 counts as not ticked here, so the button offers Select.
            If (lstRemote.SelectedItems(0).StateImageIndex = 0 Or lstRemote.SelectedItems(0).StateImageIndex = 2) Then
                Me.btnSelectSource.Text = "&Select"
                Me.btnSelectSource.Enabled = True
            Else
                Me.btnSelectSource.Text = "&Deselect"
                Me.btnSelectSource.Enabled = True
            End If
        ElseIf e.KeyCode = Keys.Space Then
            If lstRemote.SelectedItems.Count > 0 Then


                ' The flag records the row's state before the toggle, so btnSelectSource_Click
                ' ticks an unticked row and unticks a ticked one whatever the caption reads.
                If lstRemote.SelectedItems(0).StateImageIndex = 1 Then
                    m_bspaceflag = False
                ElseIf lstRemote.SelectedItems(0).StateImageIndex = 0 Then
                    m_bspaceflag = True
                End If
                btnSelectSource_Click(sender, New System.EventArgs)
            End If
        End If

    End Sub

    Private Function showNag()
        Dim objNagFrm As New frmEvaluationExceed("")
        objNagFrm.ShowDialog()

    End Function

    ''' <summary>
    ''' Shown after Finish when m_bDataTransferExceeded is set.
    ''' </summary>
    Private Function showDataTransferExceeded()

        Dim objDataTransferExceedFrm As New frmDataTransferExceeded()
        objDataTransferExceedFrm.ShowDialog()

    End Function

    ''' <summary>
    ''' Cuts arLstItemsSelected down to its first entries: 50 for a remote uncompressed backup,
    ''' otherwise 100. Example: with 120 entries and a limit of 100, index 100 is removed twenty
    ''' times, keeping entries 0 to 99.
    ''' </summary>
    Private Function removeExceededBackupItems()

        Dim limit As Integer
        If (objBackupStruct.bRemoteBackup And objBackupStruct.bCompressed = False) Then
            'Local backups are for already logged in users
            'So for them, we need to give 50 free backups
            limit = 50
        Else
            limit = 100
        End If

        While (limit <= arLstItemsSelected.Count - 1)
            arLstItemsSelected.RemoveAt(limit)
        End While

    End Function

    Private Sub lstRemote_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstRemote.MouseDown
        mousecount = 1
    End Sub

    ''' <summary>
    ''' Choosing local storage presets the destination with the profile's local folder, which Next
    ''' then checks exists.
    ''' </summary>
    Private Sub optLocally_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLocally.Click
        'assign text to the destination dir..preset with the local folder of the profile selected
        If Me.optLocally.Checked Then
            txtDestination.Text = objProfileRec.m_sLocalFolder
        End If
    End Sub

    ''' <summary>
    ''' Choosing remote storage presets the profile's remote folder as the destination path on the
    ''' server.
    ''' </summary>
    Private Sub optRemotely_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRemotely.Click
        'preset the destination dir with the remote folder of the profile selected
        If Me.optRemotely.Checked Then
            txtDestination.Text = objProfileRec.m_sRemoteFolder
        End If
    End Sub

    Private Function showLimitExceed()
        Dim objErr As New frmBackUpExceed("Backup")
        objErr.ShowDialog()
    End Function

    ''' <summary>
    ''' Callback with an IAsyncResult signature. When the progress window was cancelled, it leaves
    ''' only Cancel enabled, disconnects and closes the wizard; otherwise it does nothing.
    ''' </summary>
    Public Sub finishedBackup(ByVal ar As System.IAsyncResult)
        If (m_oFrmBakupProgress.bCancel) Then
            Me.Enabled = True
            Me.btnBack.Enabled = False
            Me.btnNext.Enabled = False
            Me.btnCancel.Enabled = True
            objFTP.FTPDisconnect()

            Dim objAbort As cAbortException = New cAbortException("Test")

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Empties the selection whenever the choice changes; an open connection is closed and replaced
    ''' by a fresh engine.
    ''' </summary>
    Private Sub optSpecific_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpecific.CheckedChanged
        'to clear all the items filled in the select source form, if the selection of backup is changed 
        'as to enable the user to select his new items 
        arLstItemsSelected.Clear()
        'disconnect the ftp connection and start with a new ftp engine
        If objFTP.IsConnected() Then
            objFTP.FTPDisconnect()
            objFTP = New CSocksFTPEngine
        End If
    End Sub

End Class
End Namespace
