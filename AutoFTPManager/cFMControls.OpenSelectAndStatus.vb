' Handles Open, Open With, Select All, Invert Selection and the status bar for the local and
' remote list views of the file manager, and adds auto-navigation helpers that keep the two panes
' in step. bIsRemoteFocused decides which pane each operation acts on. A remote open stores the
' chosen item in m_oFileToOpen and builds the progress window before it starts threadFileOpen.
' That thread connects its own engine, objOpenFileFTP, downloads the file into StartupPath\temp
' and launches it, while that engine's eBytesCopied events update the window. The status methods
' write the selection count and the summed size column into the main form's status panels.
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMSocksEngine
Imports AutoFTPManager.AFMFtpDllFacility
Imports AutoFTPManager.Ras
Imports System.IO
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Threading
Imports System.Threading.Thread
Imports acclIconComboBox
Imports AutoFTPManager.parts

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control

#Region "Open"
    ''' <summary>
    ''' Acts on the first selected item of the focused pane. Folders go to that pane's double-click
    ''' handler so the pane navigates. A remote file is downloaded on a background thread and then
    ''' launched, and a local file is launched directly. Message 125 is shown when nothing is
    ''' selected. The function has no return type, so it returns Nothing.
    ''' </summary>
    Public Function operationOpen()
        If bIsRemoteFocused = True Then
            If lstFMRemote.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(125, gfrm_main)
                Exit Function
            End If

            ' Column 4 of a remote row is treated as a folder when its text starts with "d".
            ' Entries starting with "l" are not routed here, so they take the download path,
            ' unlike in Open With.
            If lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d") Then
                lstFMRemote_DoubleClick(lstFMRemote, New System.EventArgs())
            Else
                If Not threadFileOpen Is Nothing Then
                    ' Only one remote open may run at a time. A thread that is still alive or is
                    ' sleeping or joined gets message 126 and nothing more.
                    If threadFileOpen.IsAlive = True Or threadFileOpen.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then
                        modAFMMessages.ShowMsgBox(126, gfrm_main)
                        Exit Function
                    End If
                End If

                'Create Thread
                m_oFileToOpen = lstFMRemote.SelectedItems(0)
                ' m_oFileToOpen is assigned first because openRemoteFile reads it on the new
                ' thread, not from the UI.
                threadFileOpen = New Thread(New ThreadStart(AddressOf openRemoteFile))
                threadFileOpen.Name = "Open File for File Manager"
                ' The progress window receives the thread object and the profile's description. It
                ' is a new window for each open, and openRemoteFile and the byte-count handler
                ' reach it through oFrmFileOpenProgress.
                oFrmFileOpenProgress = New frmFMProgress(threadFileOpen, modProfile.GetProfileDescForName(m_sProfileName))
                oFrmFileOpenProgress.lblFile.Text = "Downloading file..."
                oFrmFileOpenProgress.lblOverall.Text = "Downloading file to be viewed..."
                oFrmFileOpenProgress.chkAutoClose.Visible = False
                oFrmFileOpenProgress.Owner = gfrm_main
                ' The window is shown before Start, so the thread's first caption write and the
                ' first progress event find it existing.
                oFrmFileOpenProgress.Show()
                threadFileOpen.Start()
            End If
        Else
            If lstFMLocal.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(125, gfrm_main)
                Exit Function
            End If


            ' Local folders, as opposed to files, navigate through the double-click handler.
            If Directory.Exists(GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text) Then
                lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs())
            Else
                ' "My Computer" is a pseudo-path rather than a folder, so its entries are always
                ' passed to the double-click handler.
                If GetPathForList() = "My Computer" Then
                    lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs())
                Else
                    Try

                        ' Starting the path itself lets the shell choose the associated program.
                        ' If that throws, the file is opened in notepad. Message 127 appears only
                        ' when both attempts fail.
                        System.Diagnostics.Process.Start(GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text)

                    Catch ex As Exception
                        ' The file goes on the command line in this machine's form and quoted: Mono
                        ' splits a command line at spaces and drops its backslashes.
                        Try
                            System.Diagnostics.Process.Start("notepad", """" & Path.GetFullPath(GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text) & """")
                        Catch exx As Exception
                            modAFMMessages.ShowMsgBox(127, gfrm_main)
                        End Try


                    End Try
                End If

            End If

        End If
    End Function

    ''' <summary>
    ''' Runs on threadFileOpen, not the UI thread. It downloads m_oFileToOpen, the remote file that
    ''' was selected when Open was chosen, into StartupPath\temp and then opens it. Every handler
    ''' closes the progress window, and an aborted thread ends in the ThreadAbortException branch.
    ''' </summary>
    Private Sub openRemoteFile()
        ' Yes is the default, so when no local copy exists the file downloads fresh without asking
        ' the user.
        Dim iConfirmationForOverWriteLocalFile As ConfirmActionForOpenRemoteFile = ConfirmActionForOpenRemoteFile.Yes
        Dim sCurrentAddressBar As String = Me.GetLastItemFromRemoteAddressbar()
        Dim sName As String = m_oFileToOpen.Text
        ' The address bar and the name are joined with "/". When the bar is "/" this gives
        ' "//a.txt", which the next line turns into "/a.txt".
        Dim sPath As String = Me.GetLastItemFromRemoteAddressbar() & "/" & m_oFileToOpen.Text
        sPath = sPath.Replace("//", "/")
        ' Val reads only the leading numeric part of the size column, so text with no digits gives
        ' 0.
        Dim lSize As Long = CLng(Val(m_oFileToOpen.SubItems(1).Text))
        Dim sLocalPath As String = System.Windows.Forms.Application.StartupPath & "\temp\" & sName
        Try
            ' The caption must end in " (0%)". The eBytesCopied handler cuts at the last " (" and
            ' would throw if that text were missing.
            oFrmFileOpenProgress.Text = "0% - Downloading: " & sName & " (0%)"

            ' The listed name decides the local file name, so a name such as "..\x" would resolve
            ' outside temp. Such a name is refused: the window closes and nothing is connected or
            ' downloaded, though Finally still runs.
            If Not IsPathInsideFolder(sLocalPath, System.Windows.Forms.Application.StartupPath & "\temp") Then
                Me.oFrmFileOpenProgress.Close()
                Return
            End If
            ' From here on sLocalPath is absolute, so the existence test, the delete, the download
            ' and the launch all use the resolved form.
            sLocalPath = Path.GetFullPath(sLocalPath)

            ' A failure to connect throws into the catch blocks below, which close the window and
            ' show message 102.
            ConnectToFTPServerToOpenFile(objProf)

            ' The temp folder is created on first use. The check comes after the connect, so a
            ' failed connection leaves no folder behind.
            If Directory.Exists(System.Windows.Forms.Application.StartupPath & "\temp") = False Then
                Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\temp")
            End If

            ' Only an existing local copy triggers the question. The user is shown the remote size
            ' and the modification column, and the answer may be Yes, Resume or Cancel.
            If File.Exists(sLocalPath) Then
                Dim sModTime As String = m_oFileToOpen.SubItems(3).Text
                iConfirmationForOverWriteLocalFile = IsOverwriteLocalFile(sLocalPath, CStr(lSize), sModTime)
            End If

            ' Yes deletes the old copy and downloads the whole file in image (binary) transfer
            ' mode.
            If iConfirmationForOverWriteLocalFile = ConfirmActionForOpenRemoteFile.Yes Then
                If File.Exists(sLocalPath) Then
                    File.Delete(sLocalPath)
                End If
                objOpenFileFTP.FileDownLoad(sPath, sLocalPath, lSize, True, modFTPDecl.FTPTransferType.TRANSFER_IMAGE, #1/1/1857 1:01:00 AM#)
            ElseIf iConfirmationForOverWriteLocalFile = ConfirmActionForOpenRemoteFile.Resume Then
                ' Resume continues from the existing partial local file instead of starting over.
                objOpenFileFTP.FileResumeDownLoad(sLocalPath, sPath, #1/1/1857 1:01:00 AM#)
            End If
            ' The flag is cleared only on this normal path. The error handlers close the window
            ' without touching it.
            oFrmFileOpenProgress.m_bAbortThread = False
            oFrmFileOpenProgress.Close()

            ' Cancel still closes the window, but it skips the launch, and the existing local copy
            ' is left as it was.
            If iConfirmationForOverWriteLocalFile = ConfirmActionForOpenRemoteFile.Cancel Then
                Return
            End If

            Try
                ' The launch order is the same as for local files: the shell association first,
                ' then notepad, then message 127.
                System.Diagnostics.Process.Start(sLocalPath)
            Catch ex As Exception
                Try
                    System.Diagnostics.Process.Start("notepad", """" & sLocalPath & """")
                Catch exx As Exception
                    ShowMsgBox(127, gfrm_main)
                End Try
            End Try

        Catch ex As ThreadAbortException
            ' An abort from the progress window ends here, and the thread only has to close the
            ' window.
            Me.oFrmFileOpenProgress.Close()
        Catch exFtp As FtpException
            Me.oFrmFileOpenProgress.Close()
            ' Engine errors show message 102 with the engine's own message text.
            ShowMsgBoxWithOneString(102, exFtp.Message, gfrm_main)
        Catch ex As Exception
            Me.oFrmFileOpenProgress.Close()
            ShowMsgBoxWithOneString(102, ex.Message, gfrm_main)
        Finally
            ' The connection of this open ends with it. FTPDisconnect throws after closing the
            ' control socket when no data socket was opened (Cancel), and there is no engine when
            ' the name was refused before the first connect.
            Try
                objOpenFileFTP.FTPDisconnect()
            Catch exDisconnect As Exception
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' Returns True only when sPath resolves to somewhere strictly below sFolder, comparing
    ''' case-insensitively. With folder "C:\App\temp" the base is "C:\App\temp\".
    ''' "C:\App\temp\a.txt" is longer and shares that prefix, so it is True. "C:\App\temp" itself is
    ''' 11 characters against 12, so it is False. GetFullPath throws on an invalid path, and that
    ''' exception reaches the caller.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal sPath As String, ByVal sFolder As String) As Boolean
        Dim sFull As String = Path.GetFullPath(sPath)
        ' The trailing separator (the host's, as GetFullPath gives it) keeps a sibling such as
        ' "C:\App\tempX\f" from matching the prefix "C:\App\temp". TrimEnd stops the separator from
        ' being doubled when the folder already ends in one.
        Dim sBase As String = Path.GetFullPath(sFolder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' The length test rejects the folder itself and any path too short to contain the prefix,
        ' before the comparison runs.
        If sFull.Length <= sBase.Length Then
            Return False
        End If
        ' Only the first sBase.Length characters are compared, with ignoreCase set to True, so
        ' "C:\APP\TEMP\f" also matches.
        Return String.Compare(sFull, 0, sBase, 0, sBase.Length, True) = 0
    End Function

    ''' <summary>
    ''' Builds a new engine for every open, separate from the pane's own connection. It applies the
    ''' keep-alive values from RegGetGeneralSettings, then chooses the FTPConnect overload that
    ''' matches the profile's proxy type. If the proxy type matches none of the cases, the engine
    ''' stays unconnected.
    ''' </summary>
    Private Function ConnectToFTPServerToOpenFile(ByVal objProfile As modProfile.udtProfileRec)
        objOpenFileFTP = Nothing
        objOpenFileFTP = New CSocksFTPEngine()

        Dim obj As frmSettings.udtGeneralSettings = RegGetGeneralSettings()

        objOpenFileFTP.SetFTPKeepAliveSettings(obj.m_bEnableKeepAlive, obj.m_iKeepAliveIntervalSecs, obj.m_sKeepAliveCommand)
        objOpenFileFTP.ChangeModificationTimeAfterUpload = objProf.m_bChangeModificationTimeAfterUpload

        ' Each proxy type needs a different argument list. SOCKS4A differs from SOCKS4 only by a
        ' leading True, and the active-mode flag is passed only when there is no proxy.
        Select Case objProfile.m_iProxyType
            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
                objOpenFileFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_iServerPort, vbNullString, objProfile.m_bActive, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4
                objOpenFileFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4A
                objOpenFileFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5
                objOpenFileFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_bUseAunthentication, objProfile.m_iServerPort, objProfile.m_iProxyPort, objProfile.m_sLoginName, objProfile.m_sLoginPassWord, vbNullString, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP
                objOpenFileFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_bAutoDialUp, objProfile.m_sDialUpConnectionName, objProfile.m_iServerPort, vbNullString, False, False)

        End Select
    End Function

    ''' <summary>
    ''' Updates the open-file progress window from the engine's byte counts: the bar, the byte label
    ''' and the percentage at the end of the caption.
    ''' </summary>
    Private Sub objOpenFileFTP_eBytesCopied(ByVal nLastBytesCopied As Long, ByVal nBytesCopied As Long, ByVal nTotBytes As Long, ByVal lBytesPerSec As Long) Handles objOpenFileFTP.eBytesCopied
        ' A zero total would divide by zero, so the bar shows 0. For example, 512 of 2048 bytes
        ' gives CInt(25) = 25.
        If nTotBytes <> 0 Then
            Me.oFrmFileOpenProgress.prgFile.Value = CInt(100 * nBytesCopied / nTotBytes)
        Else
            Me.oFrmFileOpenProgress.prgFile.Value = 0
        End If

        ' The format "#,#" prints nothing for zero, so a zero count leaves a blank in the label.
        Me.oFrmFileOpenProgress.lblBytes.Text = "Downloaded " & nBytesCopied.ToString("#,#") & " of " & nTotBytes.ToString("#,#") & " bytes"
        Dim szString As String = oFrmFileOpenProgress.Text
        ' The text from the last " (" onward is replaced. "0% - Downloading: a.txt (0%)" at 25
        ' becomes "0% - Downloading: a.txt (25%)", and a name that contains " (" is safe because
        ' the suffix is always the last match. The leading "0% - " is never rewritten here.
        szString = szString.Substring(0, szString.LastIndexOf(" ("))
        szString = szString & " (" & CStr(oFrmFileOpenProgress.prgFile.Value) & "%)"
        oFrmFileOpenProgress.Text = szString
    End Sub

    ''' <summary>
    ''' Both context-menu Open items call the same routine, which picks the pane from
    ''' bIsRemoteFocused rather than from the menu.
    ''' </summary>
    Private Sub CMnuRtClicklvItemRemOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemRemOpen.Click
        operationOpen()
    End Sub

    Private Sub CMnuRtClicklvItemLocOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMnuRtClicklvItemLocOpen.Click
        operationOpen()
    End Sub
#End Region


#Region "OpenWith"
    ''' <summary>
    ''' Both Open With items defer to operationOpenWith, which chooses the pane by focus.
    ''' </summary>
    Private Sub cmnuLOpenWith_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuLOpenWith.Click
        operationOpenWith()
    End Sub

    Private Sub cmnuROpenWith_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuROpenWith.Click
        operationOpenWith()
    End Sub


    Public Function operationOpenWith()
        If bIsRemoteFocused = True Then
            If lstFMRemote.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(125, gfrm_main)
                Exit Function
            End If

            If lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d") Or lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("l") Then
                Call lstFMRemote_DoubleClick(lstFMRemote, New System.EventArgs())
            Else
                Dim sPath As String = Me.GetLastItemFromRemoteAddressbar() & "/" & Me.lstFMRemote.SelectedItems(0).Text
                sPath = sPath.Replace("//", "/")
                ' Only spaces are percent-encoded. Every other character of the name goes into the
                ' URL unchanged.
                sPath = sPath.Replace(" ", "%20")

                Dim sFile As String = "ftp://" & (objProf.m_sUserName & ":" & objProf.m_sPassWord & "@" & objProf.m_sHostName & "/" & sPath).Replace("//", "/")
                OpenWithDialog(gfrm_main.Handle, 0, sFile, 0)
            End If
        Else
            If lstFMLocal.SelectedItems.Count = 0 Then
                modAFMMessages.ShowMsgBox(125, gfrm_main)
                Exit Function
            End If


            If Directory.Exists(GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text) Then
                lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs())
            Else

                If GetPathForList() = "My Computer" Then
                    lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs())
                Else
                    Try
                        ' When the folder path ends in "\", as with "C:\", the join gives
                        ' "C:\\a.txt", and the Replace turns it into "C:\a.txt". Errors from the
                        ' dialog are ignored without a message.
                        OpenWithDialog(gfrm_main.Handle, 0, (GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text).Replace("\\", "\"), 0)
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Function
#End Region


    ''' <summary>
    ''' Enables the main menu's Open With only when the first selected item of the focused pane is a
    ''' file. It is disabled for no selection, for remote folders and links, and for local folders
    ''' or the "My Computer" view.
    ''' </summary>
    Public Function checkFileOpenWithVisiblityFromMenu()
        If bIsRemoteFocused = True Then
            If lstFMRemote.SelectedItems.Count <> 0 Then
                ' A remote row with only a name column carries no type information, so Open With
                ' stays disabled for it.
                If lstFMRemote.SelectedItems(0).SubItems.Count > 1 Then
                    If lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("d") Or lstFMRemote.SelectedItems(0).SubItems(4).Text.StartsWith("l") Then
                        gfrm_main.mnuFileOpenWith.Enabled = False
                    Else
                        gfrm_main.mnuFileOpenWith.Enabled = True
                    End If
                Else
                    gfrm_main.mnuFileOpenWith.Enabled = False
                End If
            Else
                gfrm_main.mnuFileOpenWith.Enabled = False
            End If
        Else
            If GetPathForList() = "My Computer" Then
                gfrm_main.mnuFileOpenWith.Enabled = False
            Else
                If lstFMLocal.SelectedItems.Count <> 0 Then
                    If Directory.Exists((GetPathForList() & "\" & Me.lstFMLocal.SelectedItems(0).Text).Replace("\\", "\")) Then
                        gfrm_main.mnuFileOpenWith.Enabled = False
                    Else
                        gfrm_main.mnuFileOpenWith.Enabled = True
                    End If
                Else
                    gfrm_main.mnuFileOpenWith.Enabled = False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' With auto-navigation on, opens the remote folder or link whose name matches szFolderName
    ''' case-insensitively. It selects the row, sets selitem to it, and runs the double-click
    ''' handler. Only the first match is used.
    ''' </summary>
    Private Function checkForSameRemoteFolder(ByVal szFolderName As String)
        If gfrm_main.mnuToolsAutoNavigation.Checked = False Then
            Exit Function
        End If

        Dim iCount As Integer

        For iCount = 0 To Me.lstFMRemote.Items.Count - 1
            If Me.lstFMRemote.Items(iCount).Text.ToLower = szFolderName.ToLower And Me.lstFMRemote.Items(iCount).SubItems(4).Text.ToLower.StartsWith("d") = True Then
                Me.lstFMRemote.Items(iCount).Selected = True
                selitem = lstFMRemote.SelectedItems(0)
                lstFMRemote_DoubleClick(lstFMRemote, New System.EventArgs())
                Exit For
            End If

            If Me.lstFMRemote.Items(iCount).Text.ToLower = szFolderName.ToLower And Me.lstFMRemote.Items(iCount).SubItems(4).Text.ToLower.StartsWith("l") = True Then
                Me.lstFMRemote.Items(iCount).Selected = True
                selitem = lstFMRemote.SelectedItems(0)
                lstFMRemote_DoubleClick(lstFMRemote, New System.EventArgs())
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' The local counterpart of checkForSameRemoteFolder. The first row whose name matches ends the
    ''' search. It navigates only if that name is an existing directory, so a matching file stops
    ''' the search without navigating.
    ''' </summary>
    Private Function checkForSameLocalFolder(ByVal szFolderName As String)
        If gfrm_main.mnuToolsAutoNavigation.Checked = False Then
            Exit Function
        End If

        If GetPathForList() = "My Computer" Then
            Exit Function
        End If

        Dim iCount As Integer

        For iCount = 0 To Me.lstFMLocal.Items.Count - 1
            If Me.lstFMLocal.Items(iCount).Text.ToLower = szFolderName.ToLower Then
                Dim szPath As String = GetPathForList() & "\" & szFolderName
                szPath = szPath.Replace("\\", "\")
                If Directory.Exists(szPath) Then
                    Me.lstFMLocal.Items(iCount).Selected = True
                    selitem = lstFMLocal.SelectedItems(0)
                    lstFMLocal_DoubleClick(lstFMLocal, New System.EventArgs())
                    Exit For
                Else
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' If the local folder's last segment ends the remote address, the remote pane goes up one
    ''' level. For example, "C:\web\site" (or "/web/site") and "/home/site" both end in "site". A
    ''' trailing "\", as in "C:\", gives no segment, so nothing happens.
    ''' </summary>
    Private Function checkForRemoteOneLevelUp(ByVal szLocalDir As String)
        If gfrm_main.mnuToolsAutoNavigation.Checked = False Then
            Exit Function
        End If
        If szLocalDir.EndsWith("\") Then
            Exit Function
        End If
        ' With no separator, LastIndexOfAny returns -1, and Substring(0) keeps the whole string as
        ' the segment.
        Dim szFolder As String = szLocalDir.Substring(szLocalDir.LastIndexOfAny("\/".ToCharArray) + 1)

        szFolder = szFolder.ToLower
        ' The "/" prefix forces a whole-segment match, so "/home/mysite" does not match "site".
        If Me.GetLastItemFromRemoteAddressbar.ToLower.EndsWith("/" & szFolder) Then
            RemoteTB_Up()
        End If
    End Function


    ''' <summary>
    ''' Mirrors checkForRemoteOneLevelUp. If the last segment of the remote folder ends the local
    ''' path, the local pane goes up one level. For example, remote "/home/site" with local
    ''' "C:\web\site" calls LocalTB_Up.
    ''' </summary>
    Private Function checkForLocalOneLevelUp(ByVal szRemoteDir As String)
        If gfrm_main.mnuToolsAutoNavigation.Checked = False Then
            Exit Function
        End If

        If GetPathForList() = "My Computer" Then
            Exit Function
        End If

        ' A remote path ending in "/", such as the root "/", has no last segment, so nothing
        ' changes.
        If szRemoteDir.EndsWith("/") Then
            Exit Function
        End If
        Dim szFolder As String = szRemoteDir.Substring(szRemoteDir.LastIndexOf("/") + 1)

        szFolder = szFolder.ToLower
        Dim szLocalPath As String = GetPathForList().ToLower
        ' Both separators are accepted, so the local path can end in "\site" or "/site".
        If szLocalPath.EndsWith("\" & szFolder) Or szLocalPath.EndsWith("/" & szFolder) Then
            LocalTB_Up()
        End If
    End Function

#Region "EditSelect-InvertSelect"

    ''' <summary>
    ''' Select() gives the list focus before the items are selected. The status bar is then
    ''' refreshed once for the new selection.
    ''' </summary>
    Public Function operationSelectAll()
        Dim iIndex As Integer

        If bIsRemoteFocused = True Then
            Me.lstFMRemote.Select()
            For iIndex = 0 To Me.lstFMRemote.Items.Count - 1
                Me.lstFMRemote.Items(iIndex).Selected = True
            Next
            showRemoteStatus()
        Else
            Me.lstFMLocal.Select()
            For iIndex = 0 To Me.lstFMLocal.Items.Count - 1
                Me.lstFMLocal.Items(iIndex).Selected = True
            Next
            showLocalStatus()
        End If
    End Function

    ''' <summary>
    ''' Flips every row of the focused list. Each index is tested before it is changed, so the test
    ''' always sees that row's original state, whether moColl is a snapshot or follows the list.
    ''' </summary>
    Public Function operationInvertSelection()
        If bIsRemoteFocused = True Then
            Me.lstFMRemote.Select()
            Dim moColl As ListView.SelectedIndexCollection = Me.lstFMRemote.SelectedIndices
            Dim iIndex As Integer
            For iIndex = 0 To Me.lstFMRemote.Items.Count - 1
                If moColl.Contains(iIndex) = False Then
                    Me.lstFMRemote.Items(iIndex).Selected = True
                Else
                    Me.lstFMRemote.Items(iIndex).Selected = False
                End If

            Next
            showRemoteStatus()
        Else
            Me.lstFMLocal.Select()

            Dim moColl As ListView.SelectedIndexCollection = Me.lstFMLocal.SelectedIndices
            Dim iIndex As Integer

            For iIndex = 0 To Me.lstFMLocal.Items.Count - 1
                If moColl.Contains(iIndex) = False Then
                    Me.lstFMLocal.Items(iIndex).Selected = True
                Else
                    Me.lstFMLocal.Items(iIndex).Selected = False
                End If
            Next
            showLocalStatus()
        End If
    End Function
#End Region


    ''' <summary>
    ''' Refreshes the status bar for whichever pane bIsRemoteFocused names.
    ''' </summary>
    Public Function showLocalOrRemoteStatus()
        If bIsRemoteFocused = True Then
            showRemoteStatus()
        Else
            showLocalStatus()
        End If
    End Function

#Region "Status"
    ''' <summary>
    ''' Panel 0 shows the item count, panel 1 the size and panel 2 the pane. Any exception is
    ''' swallowed, for example from a size text that CLng cannot convert. The panels may then be
    ''' left partly updated, because panel 0 is written before the size is computed.
    ''' </summary>
    Private Function showLocalStatus()
        Try
            If Me.lstFMLocal.SelectedItems.Count = 0 Then
                gfrm_main._statusBar.Panels(0).Text = CStr(Me.lstFMLocal.Items.Count) & " object(s)"
                gfrm_main._statusBar.Panels(1).Text = "0 bytes"
                gfrm_main._statusBar.Panels(2).Text = "Local Folder"
            Else
                gfrm_main._statusBar.Panels(0).Text = CStr(Me.lstFMLocal.SelectedItems.Count) & " object(s) selected"
                gfrm_main._statusBar.Panels(1).Text = getLocalSelectedSize()
                gfrm_main._statusBar.Panels(2).Text = "Local Folder"
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Function showRemoteStatus()
        Try
            If Me.lstFMRemote.SelectedItems.Count = 0 Then
                gfrm_main._statusBar.Panels(0).Text = CStr(Me.lstFMRemote.Items.Count) & " object(s)"
                gfrm_main._statusBar.Panels(1).Text = "0 bytes"
                gfrm_main._statusBar.Panels(2).Text = "Remote Folder"
            Else
                gfrm_main._statusBar.Panels(0).Text = CStr(Me.lstFMRemote.SelectedItems.Count) & " object(s) selected"
                gfrm_main._statusBar.Panels(1).Text = getRemoteSelectedSize()
                gfrm_main._statusBar.Panels(2).Text = "Remote Folder"
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sums column 1 of the selected rows. Rows without that column, or with a blank or Nothing
    ''' value, add nothing. Text that CLng cannot convert throws into the caller's catch. For
    ''' example, 1024 + 512 = 1536 becomes "1.50 KB".
    ''' </summary>
    Private Function getLocalSelectedSize() As String
        Dim iIndex As Integer
        Dim lSize As Long
        For iIndex = 0 To Me.lstFMLocal.SelectedItems.Count - 1
            If Me.lstFMLocal.SelectedItems(iIndex).SubItems.Count > 1 Then
                If Not Me.lstFMLocal.SelectedItems(iIndex).SubItems(1).Text Is Nothing Then
                    If Me.lstFMLocal.SelectedItems(iIndex).SubItems(1).Text.Trim <> "" Then
                        lSize += CLng(Me.lstFMLocal.SelectedItems(iIndex).SubItems(1).Text)
                    End If
                End If
            End If
        Next

        Return getStringOfSize(lSize)
    End Function

    ''' <summary>
    ''' Divides by 1024 and raises the level, recursively, until the value is under 1024. It then
    ''' formats to three decimals and drops the last character. For example, (2048, 1) gives 2 at
    ''' level 2, "2.000", then "2.00 KB".
    ''' </summary>
    Private Function getStringOfileSize(ByVal dSize As Double, ByVal iLevel As Integer) As String
        If dSize < 1024 Then
            Dim szString As String = FormatNumber(dSize, 3, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            szString = szString.Substring(0, szString.Length - 1)
            If szString = "0.00" Then
                szString = "0"
            End If
            Return szString & " " & returnBytesLevel(iLevel)
        Else
            Return getStringOfileSize(dSize / 1024, iLevel + 1)
        End If
    End Function

    ''' <summary>
    ''' The thresholds are 1024, 1024² and 1024³. Values under 1024, negatives included, print as
    ''' whole bytes, such as "500 bytes". Larger values keep three decimals in the current culture's
    ''' format and lose the final digit, so 5,242,880 becomes "5.000" and then "5.00 MB".
    ''' </summary>
    Private Function getStringOfSize(ByVal lSize As Long) As String
        Dim dConversion As Double
        If lSize < 1024 Then
            Return CStr(lSize) + " " + returnBytesLevel(1)
        ElseIf (lSize >= 1024 And lSize < 1048576) Then
            dConversion = lSize / 1024
            Dim szString As String = FormatNumber(dConversion, 3, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            szString = szString.Substring(0, szString.Length - 1)
            Return szString + " " + returnBytesLevel(2)
        ElseIf (lSize >= 1048576 And lSize < 1073741824) Then
            dConversion = lSize / 1048576
            Dim szString As String = FormatNumber(dConversion, 3, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            szString = szString.Substring(0, szString.Length - 1)
            Return szString + " " + returnBytesLevel(3)
        ElseIf (lSize >= 1073741824) Then
            dConversion = lSize / 1073741824
            Dim szString As String = FormatNumber(dConversion, 3, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            szString = szString.Substring(0, szString.Length - 1)
            Return szString + " " + returnBytesLevel(4)
        End If
    End Function

    ''' <summary>
    ''' Works like getLocalSelectedSize, but sums column 1 of the remote list's selected rows.
    ''' </summary>
    Private Function getRemoteSelectedSize() As String
        Dim iIndex As Integer
        Dim lSize As Long
        For iIndex = 0 To Me.lstFMRemote.SelectedItems.Count - 1
            If Me.lstFMRemote.SelectedItems(iIndex).SubItems.Count > 1 Then
                If Not Me.lstFMRemote.SelectedItems(iIndex).SubItems(1).Text Is Nothing Then
                    If Me.lstFMRemote.SelectedItems(iIndex).SubItems(1).Text.Trim <> "" Then
                        lSize += CLng(Me.lstFMRemote.SelectedItems(iIndex).SubItems(1).Text)
                    End If
                End If
            End If
        Next

        Return getStringOfSize(lSize)
    End Function

    ''' <summary>
    ''' Levels 1 to 5 map to unit names. Any other level falls through and returns Nothing, which
    ''' leaves the unit empty when concatenated.
    ''' </summary>
    Private Function returnBytesLevel(ByVal iLevel As Integer) As String
        Select Case iLevel
            Case 1
                Return "bytes"
            Case 2
                Return "KB"
            Case 3
                Return "MB"
            Case 4
                Return "GB"
            Case 5
                Return "TB"
        End Select
    End Function
#End Region


    ''' <summary>
    ''' Reads the flag through RegGetGeneralSettings on every call, so no value is cached here.
    ''' </summary>
    Private Function getFlagContinueOnError() As Boolean
        Return RegGetGeneralSettings.m_bContinueOnError
    End Function

    Private Sub lstFMLocal_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFMLocal.KeyUp
        ' Navigation keys move the selection without any mouse-up, so these key releases also
        ' refresh the status.
        If (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Or (e.KeyCode = Keys.PageDown) Or (e.KeyCode = Keys.PageUp) Then
            showLocalStatus()
        End If
    End Sub

    ''' <summary>
    ''' Only a left-button release refreshes the local status.
    ''' </summary>
    Private Sub lstFMLocal_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFMLocal.MouseUp
        If e.Button = MouseButtons.Left Then
            showLocalStatus()
        End If
    End Sub

    Private Sub lstFMRemote_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFMRemote.KeyUp
        If (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Or (e.KeyCode = Keys.PageDown) Or (e.KeyCode = Keys.PageUp) Then
            showRemoteStatus()
        End If
    End Sub

    ''' <summary>
    ''' Only a left-button release refreshes the remote status, matching the local handler.
    ''' </summary>
    Private Sub lstFMRemote_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFMRemote.MouseUp
        If e.Button = MouseButtons.Left Then
            showRemoteStatus()
        End If
    End Sub

    ''' <summary>
    ''' The first selected item becomes the current item, which a later mouse down or key press
    ''' hands to the open, rename and drag routines as selitem. The status bar follows the
    ''' selection of the list the user works in.
    ''' </summary>
    Private Sub lstFMLocal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMLocal.SelectedIndexChanged
        If lstFMLocal.SelectedItems.Count > 0 Then
            m_lvLocCurrentItem = lstFMLocal.SelectedItems(0)
        Else
            m_lvLocCurrentItem = Nothing
        End If
        If lstFMLocal.Focused Then showLocalStatus()
    End Sub

    ''' <summary>
    ''' The remote counterpart of the local handler. The status is written only when this list has
    ''' focus, so a selection change made by code in the unfocused pane does not overwrite the other
    ''' pane's status.
    ''' </summary>
    Private Sub lstFMRemote_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFMRemote.SelectedIndexChanged
        If lstFMRemote.SelectedItems.Count > 0 Then
            m_lvRemCurrentItem = lstFMRemote.SelectedItems(0)
        Else
            m_lvRemCurrentItem = Nothing
        End If
        If lstFMRemote.Focused Then showRemoteStatus()
    End Sub


    ''' <summary>
    ''' selitem takes the item stored by the last selection change. Either value of
    ''' m_bIsStartOfFilesPrev turns on dropping for both lists.
    ''' </summary>
    Private Sub lstFMLocal_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFMLocal.MouseDown
        selitem = m_lvLocCurrentItem
        Try

            If m_bIsStartOfFilesPrev = False Then
                Me.lstFMRemote.AllowDrop = True
                Me.lstFMLocal.AllowDrop = True
            Else
                Me.lstFMRemote.AllowDrop = True
                Me.lstFMLocal.AllowDrop = True
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
