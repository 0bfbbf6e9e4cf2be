Option Strict Off
Option Explicit On

Imports AutoFTPManager.Structures
Imports System.IO
Imports System.Threading
Imports vbAccelerator.Components.Controls
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Security
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.StateClass

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control


#Region " Windows Form Designer generated code "

#End Region


#Region "Class Level Variables"

    'The Filter text selected by the user in the filemask form
    'This is the thread object for the permormimg direct transfer operations like delete,upload and download ...

#End Region
#Region "Local Toolbar"

#Region "UploadOrDeleteOrFilter"
    ''' <summary>
    ''' When Upload is choosen for any soorces, then the following function
    ''' is called to upload the mentioned files on the particular remote
    ''' source
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_UpLoad()
        ' Starts a direct upload of the selected files, or of dropped files when m_bDragUpload is
        ' set, on a background thread with a progress window.
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            If Me.m_oDirectTransferThread IsNot Nothing Then
                ' Only the exact states Running and WaitSleepJoin block a new start. A finished or
                ' never-started thread lets the field be replaced by a new one.
                If Me.m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Running Or Me.m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_TransferAlreadyInProgress, gfrm_main)
                    Exit Sub
                End If
            End If

            If Me.m_threadDataTransfer IsNot Nothing Then
                If Me.m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running Or Me.m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_TransferAlreadyInProgress, gfrm_main)
                    Exit Sub
                End If
            End If


            ' A drag-and-drop upload carries its own files, so the list selection and the "My
            ' Computer" root are only checked for toolbar uploads.
            If Not m_bDragUpload Then
                If lstFMLocal.SelectedItems.Count = 0 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_FileNotSelected, gfrm_main)
                    lstFMLocal.Focus()
                    Exit Sub
                Else
                    ' "My Computer" is the root entry of the combo box and has no folder to upload
                    ' from.
                    If (cmbLocal.Text = "My Computer") Then
                        ShowMsgBox(AFM_Message.AFM_Messages.Message_CantUpload, gfrm_main)
                        Exit Sub
                    End If
                End If
            End If

            ' The thread is created first because the progress form's constructor takes it.
            m_oDirectTransferThread = New System.Threading.Thread(AddressOf directUpload)
            m_oDirectTransferThread.Name = "Direct transfer for File Manager"

            ' Any earlier progress window is closed and disposed so that only one is ever owned by
            ' this control.
            If Me.m_oFrmProgress IsNot Nothing Then
                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If

            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, modProfile.GetProfileDescForName(Me.m_sProfileName))

            m_oFrmProgress.lblFile.Text = "Starting upload operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for upload operations..."

            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()

            ' Started only after Show, so the progress window exists before the worker begins.
            m_oDirectTransferThread.Start()

        Catch ex As Threading.ThreadAbortException
            ' The drag flag is reset on failure so the next toolbar upload does the selection
            ' checks again.
            m_bDragUpload = False
        Catch ex As Exception
            m_bDragUpload = False
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_UpLoad"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose: Marks Items For Upload
    ''' <summary>
    ''' Functio which marks the files which are selected from the local listview
    ''' to be uploaded
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Mark_UpLoad()
        ' Marks the selected items for a later upload and takes them off the delete marks, so no
        ' path is marked for both.
        Try
            Dim oLv As System.Windows.Forms.ListViewItem
            Dim sFile As String
            Dim arfile() As String
            Dim spath As String
            Dim iCount As Integer

            'Show the wait cursor
            If Cursor Is m_BusyCursor Then Exit Sub

            ' Marking proceeds only when showLocalMarkMessage returns False for the current
            ' folder.
            If Not showLocalMarkMessage(GetPathForList()) Then
                ' The busy cursor is set before the checks, so every early exit below must restore
                ' m_NormalCursor.
                Cursor = m_BusyCursor
                If lstFMLocal.SelectedItems.Count = 0 Then
                    Cursor = m_NormalCursor
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_FileNotSelected, gfrm_main)
                    lstFMLocal.Focus()
                    Exit Sub
                End If

                If lstFMLocal.SelectedItems.Count Then
                    ' Only the first selected item is tested; a blank name there is treated as no
                    ' selection.
                    If lstFMLocal.SelectedItems.Item(0).Text.Trim = "" Then
                        Cursor = m_NormalCursor
                        ShowMsgBox(AFM_Message.AFM_Messages.Message_FileNotSelected, gfrm_main)
                        Exit Sub
                    End If
                End If

                ' The trailing "\" is stripped so joining with "\" & name works for drive roots
                ' too: "C:\" becomes "C:", then "C:\a.txt".
                spath = GetPathForList()
                If spath.EndsWith("\") Then
                    spath = spath.Substring(0, spath.Length - 1)
                End If

                For Each oLv In lstFMLocal.SelectedItems
                    ' State image 0 is the upload mark, 2 the delete mark, and -1 clears the mark.
                    oLv.StateImageIndex = 0
                    oLv.Tag = "Upload"

                    'Mark the filelist files
                    'Create a list of files that are to be uploaded as such
                    'so that when this function is called for another source, that 
                    'files should not be included there
                    If Directory.Exists(spath & "\" & oLv.Text) Then
                        'It is a directory , so must get files that are in that directory and add entries to list indiviually
                        'Remove that directory entries from deletelist
                        removeDeleteEntries(spath & "\" & oLv.Text)

                        'if downloadfilelist already contains that directory then do not add
                        If arLstUploadFiles.IndexOf(spath & "\" & Trim(oLv.Text)) = -1 Then
                            'Add list entry
                            'ADD this sub directory to the list
                            arLstUploadFiles.Add(spath & "\" & Trim(oLv.Text))
                        End If

                        'For files in this sub directory
                        'First remove the directory entries for delete list
                        arfile = Directory.GetFiles(spath & "\" & Trim(oLv.Text))
                        ' Directory.GetFiles returns only the files directly in the folder, not
                        ' those in its subfolders.
                        For Each sFile In arfile
                            'ADD the files of this directory to the list
                            arLstUploadFiles.Add("*" & sFile)
                            removeDeleteEntries((sFile))

                            'if selected directory contains a file in delete list, then must delete that from list
                        Next
                        MarkForUpload(spath & "\" & oLv.Text)
                    Else
                        'download filelist should not contain the selected file
                        'first check if the required file is in the list,
                        'if yes do not add it to the list
                        If arLstUploadFiles.IndexOf("*" & spath & "\" & Trim(oLv.Text)) = -1 Then
                            arLstUploadFiles.Add("*" & spath & "\" & Trim(oLv.Text))
                        End If
                        removeDeleteEntries(spath & "\" & Trim(oLv.Text))

                    End If
                Next oLv

                Cursor = m_NormalCursor
            End If
        Catch ex As Threading.ThreadAbortException
            Cursor = m_NormalCursor
        Catch ex As Exception
            Cursor = m_NormalCursor
            ' The exact type is compared, so only UnauthorizedAccessException itself gets the
            ' permission message and subclasses go to the error report.
            If ex.GetType.Equals(GetType(System.UnauthorizedAccessException)) Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.Message_NoSufficientFileLevelPermissions, ex.Message, gfrm_main)
            Else
                'For Generic External Dependent Error 
                Dim oFrmSendError As New frmSendError
                With oFrmSendError
                    .FormNameForBug = "cFMControls"
                    .SubroutineNameForBug = "LocalTB_Mark_UpLoad"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With

                oFrmSendError.ShowDialog()

            End If
        End Try
    End Sub

    'Purpose:
    '   Clear Action
    ''' <summary>
    ''' Function is called when the Local toolbar->Clear action button is pressed
    ''' removes the selected directory/file entries from uplist, delete list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_CLearAction()
        ' Removes upload and delete marks from the selected items, both in the list view and in
        ' the mark lists.
        Try
            Dim sFile As String
            Dim arfile() As String
            Dim iIndex As Integer
            Dim oLv As ListViewItem
            Dim spath As String

            'If the pointer is trying to perform some operation return
            If Me.Cursor Is Me.m_BusyCursor Then Exit Sub

            Me.Cursor = Me.m_BusyCursor
            'if path is F: \ then no need to remove the trailing '\' character
            spath = GetPathForList()
            If spath.EndsWith("\") Then
                spath = spath.Substring(0, spath.Length - 1)
            End If


            For Each oLv In lstFMLocal.SelectedItems

                oLv.StateImageIndex = -1
                ' Tag is set to the string "Nothing", not to the Nothing value.
                oLv.Tag = "Nothing"

                'thus when the user selects item and clears the action for that item ,
                'we check if local binary file has that perticular item action entry , if yes delete it else leave as it is
                If m_arLstDeleteLocalFiles.IndexOf(spath & "\" & oLv.Text) <> -1 Then
                    m_arLstDeleteLocalFiles.Remove(spath & "\" & oLv.Text)
                    removeDeleteEntries(spath & "\" & oLv.Text)
                End If

                'Remove the entries from uploadlist
                If Directory.Exists(spath & "\" & oLv.Text) Then
                    ' For a folder, both its bare entry and the "*" entry of each file directly in
                    ' it are removed. ArrayList.Remove drops only the first match.
                    iIndex = arLstUploadFiles.IndexOf(spath & "\" & Trim(oLv.Text))
                    If iIndex <> -1 Then
                        arLstUploadFiles.Remove(spath & "\" & Trim(oLv.Text))
                    End If

                    arfile = Directory.GetFiles(spath & "\" & Trim(oLv.Text))
                    For Each sFile In arfile
                        iIndex = arLstUploadFiles.IndexOf("*" & sFile)
                        If iIndex <> -1 Then
                            arLstUploadFiles.Remove("*" & sFile)
                        End If
                    Next
                    MarkForClear(spath & "\" & oLv.Text)
                Else
                    'if file is not directory
                    If arLstUploadFiles.IndexOf("*" & spath & "\" & Trim(oLv.Text)) <> -1 Then
                        arLstUploadFiles.Remove("*" & spath & "\" & Trim(oLv.Text))
                    End If
                End If
            Next oLv
            Me.Cursor = Me.m_NormalCursor
        Catch ex As Threading.ThreadAbortException
            Me.Cursor = Me.m_NormalCursor
        Catch ex As Exception
            Me.Cursor = Me.m_NormalCursor
            If ex.GetType.Equals(GetType(System.UnauthorizedAccessException)) Then
                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.Message_NoSufficientFileLevelPermissions, ex.Message, gfrm_main)
            Else
                'IO Exceptions do not show Send Error
                If IsGenIOException(ex) Then
                    MsgBox(ex.Message)
                Else
                    'For Generic External Dependent Error 
                    Dim oFrmSendError As New frmSendError
                    With oFrmSendError
                        .FormNameForBug = "cFMControls"
                        .SubroutineNameForBug = "LocalTB_CLearAction"
                        .ErrDescriptionForBug = ex.Message
                        .Errn = -1
                        .ErrStacktrace = ex.StackTrace
                        .Errp = ex.Source
                    End With

                    oFrmSendError.ShowDialog()
                End If

            End If
        End Try
    End Sub

    'Purpose: delete
    Private Sub LocalTB_Delete()
        ' Asks for confirmation and then deletes the selected local items on a background thread
        ' with a progress window.
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            If Me.m_oDirectTransferThread IsNot Nothing Then
                If Me.m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.Running Or Me.m_oDirectTransferThread.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_TransferAlreadyInProgress, gfrm_main)
                    Exit Sub
                End If
            End If

            If Me.m_threadDataTransfer IsNot Nothing Then
                If Me.m_threadDataTransfer.ThreadState = System.Threading.ThreadState.Running Or Me.m_threadDataTransfer.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_TransferAlreadyInProgress, gfrm_main)
                    Exit Sub
                End If
            End If

            ' While m_bEdit is set, Delete is ignored without a message.
            If m_bEdit Then
                Exit Sub
            End If

            If lstFMLocal.SelectedItems.Count > 0 Then
                If GetPathForList() = "My Computer" Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_CantDeleteFromMycomputer, gfrm_main)
                    Exit Sub
                Else
                    ' Only an explicit No cancels; any other answer goes on to the delete.
                    If ShowMsgBox(AFM_Message.AFM_Messages.Message_DeletePromtMessage, gfrm_main) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            Else
                If lstFMLocal.SelectedItems.Count = 0 Then
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_DeleteSelect, gfrm_main)
                    Exit Sub
                End If
            End If

            'Initialise the List level delete array
            If Not (Me.m_arlstDeleteLocalList Is Nothing) Then
                ' Emptied before each run so entries from a previous delete are not processed
                ' again.
                m_arlstDeleteLocalList.Clear()
            End If
            'Call functions to add entries 

            m_oDirectTransferThread = New System.Threading.Thread(AddressOf DirectLocalDelete)
            m_oDirectTransferThread.Name = "Direct transfer for File Manager"

            If Me.m_oFrmProgress IsNot Nothing Then
                m_oFrmProgress.Close()
                m_oFrmProgress.Dispose()
                m_oFrmProgress = Nothing
            End If

            m_oFrmProgress = New frmFMProgress(m_oDirectTransferThread, modProfile.GetProfileDescForName(Me.m_sProfileName))

            m_oFrmProgress.lblFile.Text = "Starting delete operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for delete operations..."

            m_oFrmProgress.Owner = gfrm_main
            m_oFrmProgress.Show()

            m_oDirectTransferThread.Start()


        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Delete"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose: Marks Items For Delete
    ''' <summary>
    ''' Marks the selected Local items to be deleted in th elist view and in the 
    ''' array for final deletion of the entries by the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Mark_Delete()
        ' Marks the selected items for a later delete. An item already marked for upload has that
        ' mark removed first.
        Try
            Dim oLv As ListViewItem
            Dim sPath As String

            If Cursor Is m_BusyCursor Then Exit Sub

            If Not showLocalMarkMessage(GetPathForList()) Then

                If lstFMLocal.SelectedItems.Count = 0 Then
                    Cursor = m_NormalCursor
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_DeleteSelect, gfrm_main)
                    Exit Sub
                End If

                If lstFMLocal.SelectedItems.Count Then
                    If lstFMLocal.SelectedItems.Item(0).Text.Trim = "" Then
                        Cursor = m_NormalCursor
                        ShowMsgBox(AFM_Message.AFM_Messages.Message_DeleteSelect, gfrm_main)
                        Exit Sub
                    End If
                End If

                sPath = GetPathForList()
                If sPath.EndsWith("\") Then
                    sPath = sPath.Substring(0, sPath.Length - 1)
                End If

                For Each oLv In lstFMLocal.SelectedItems
                    'Mark the filelist files
                    'Create a list of files that are to be deleted as such
                    'so that when this function is called for another source, that 
                    'files should not be included there

                    If arLstUploadFiles.IndexOf(sPath & "\" & oLv.Text) = -1 And arLstUploadFiles.IndexOf("*" & sPath & "\" & oLv.Text) = -1 Then
                        'Check if the file to  be deleted is contained in uploadlist already, if no then add entry to m_arlstDeleteLocalFiles
                        If m_arLstDeleteLocalFiles.IndexOf(sPath & "\" & oLv.Text) = -1 Then
                            'if this is alerady added to this list donot add again
                            m_arLstDeleteLocalFiles.Add(sPath & "\" & oLv.Text)
                        End If
                    Else
                        'If the file to be added here is in the uploadlist then remove the entry from there
                        If arLstUploadFiles.IndexOf(sPath & "\" & oLv.Text) <> -1 Then
                            arLstUploadFiles.Remove(sPath & "\" & oLv.Text)
                        ElseIf arLstUploadFiles.IndexOf("*" & sPath & "\" & oLv.Text) <> -1 Then
                            arLstUploadFiles.Remove("*" & sPath & "\" & oLv.Text)
                        End If

                        removeUploadEntries(sPath & "\" & oLv.Text)

                        'Now add the entry to delete list
                        m_arLstDeleteLocalFiles.Add(sPath & "\" & oLv.Text)
                    End If
                    ' Every selected item gets the delete mark image, whichever branch handled it.
                    oLv.StateImageIndex = 2
                Next oLv
            End If
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Mark_Delete"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose:
    '   Filter
#Region "Filter"
    ''' <summary>
    ''' Filter used to provide a filter while displaying the items in the folder 
    ''' in folder browser
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Filter()
        ' Asks for an extension filter and reloads the current local folder with it.
        Try
            Dim fmask As FileMask
            Dim bflag As Boolean
            fmask = New FileMask
            bflag = False

            'If cursor is already busy then some processing is already active
            'Exit
            If Cursor Is m_BusyCursor Then fmask.Dispose() : Exit Sub

            ' The dialog is shown again until the text contains a dot, so an empty or dotless
            ' entry keeps prompting, whatever button closed the dialog.
            While Not bflag
                ' The dialog opens with the filter in use.
                fmask.txtExt.Text = sFilterText

                fmask.ShowDialog(Me)

                'So here we don't need to set the filter to All files
                'Just reload the current folder using frmbrowser method
                sFilterText = fmask.txtExt.Text

                If sFilterText.IndexOf(".") <> -1 Then
                    ' Everything from the first dot on is kept and prefixed with "*": "report.txt"
                    ' becomes "*.txt", "a.tar.gz" becomes "*.tar.gz", ".log" becomes "*.log".
                    sFilterText = sFilterText.Substring(sFilterText.IndexOf("."))
                    sFilterText = "*" & sFilterText
                    bflag = True
                Else
                    ShowMsgBox(AFM_Message.AFM_Messages.Message_InvalidFilter, gfrm_main)
                End If

            End While
            fmask.Dispose()
            ' Calling the combo box handler relists the current folder, now using sFilterText.
            cmbLocal_SelectedIndexChanged(Me.cmbLocal, New System.EventArgs)
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Filter"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

#End Region

#Region "ViewOptionsOnNormalToolBar"
    'Purpose: Shows the listview in large icon view
    ''' <summary>
    ''' Shows the listview in Large Icon view 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Views_Large()
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            ' The toolbar reuses the menu handler so both paths set the view the same way, then
            ' mainMenuViewUpdations is given the list.
            MnuLargeIcon_Click(MnuLargeIcon, New EventArgs)
            mainMenuViewUpdations(lstFMLocal)

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Views_Large"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose: shows in Small icon view
    ''' <summary>
    ''' Sets the view of ListView as small icon view 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Views_Small()
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            MnuSmIcon_Click(MnuSmIcon, New EventArgs)
            mainMenuViewUpdations(lstFMLocal)

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Views_Small"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose:
    '   shows in list view 
    'Shows the folder browser in list view
    ''' <summary>
    ''' Shows the view in LIst view 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Views_List()
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            MnuLst_Click(MnuLst, New EventArgs)
            mainMenuViewUpdations(lstFMLocal)

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Views_List"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

    'Purpose:
    '   Shows the folder browser in details view
    ''' <summary>
    ''' SHows the view OF Listview in Details view 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LocalTB_Views_Details()
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            MnuDetails_Click(MnuDetails, New EventArgs)
            mainMenuViewUpdations(lstFMLocal)
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "LocalTB_Views_Details"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "Remote Toolbar"



#Region "BackandUpDir"
    'Purpose: 
    '   goto the previous folder that is Viwed in Remote Address (cmbrRemote)
    Private Sub RemoteTB_Back()
        Dim sstring As String

        ' Steps the remote pane back to the previously viewed folder and updates the Back button.
        Try
            'If the busy-cursor is already displayed,
            'then some processing is already active
            'Exit the program so that another processing should not be activated
            If Cursor Is m_BusyCursor Then Exit Sub

            'when user clicks on the previous button all folders are showing in the remote address bar -->back will delete except first one

            sstring = GetLastItemFromRemoteAddressbar()
            ' checkForLocalOneLevelBack is only called when the remote pane has focus.
            If bIsRemoteFocused Then
                checkForLocalOneLevelBack(sstring)
            End If
            ShowRemoteBackFolder()
            ' Back stays enabled only while the history list exists and still has entries; a
            ' missing or emptied list disables it.
            If Not sRemoteBackList Is Nothing Then
                If sRemoteBackList.Count > 0 Then
                    EnableBack(True)
                Else
                    EnableBack(False)
                End If
            Else
                EnableBack(False)
            End If


        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            'For Generic External Dependent Error 
            Dim oFrmSendError As New frmSendError
            With oFrmSendError
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoteTB_Back"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With

            oFrmSendError.ShowDialog()
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
