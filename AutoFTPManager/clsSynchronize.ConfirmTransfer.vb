' Turns the class's pending synchronization lists into queued transfer jobs, after filtering them
' and, where a pass asks, letting the user drop folders, files and replacements item by item.
' confirmDataTransfer runs the include, ignore and association filters first. It then walks the
' new-folder lists, the new-file lists and the two replacement lists, marking dropped entries with
' "-1" or removing them, and finally records and queues what survives on m_oMainSynchThread.
' cancelUploadFolder and cancelDownloadFolder blank a folder and everything beneath it in the
' matching folder and file lists, so one answer about a parent covers all its children. Every step
' works on the same shared ArrayLists, so folder decisions must be settled before the file passes
' test whether a file lies under a folder that is still to be created.
Imports System.IO
Namespace AutoFTPManager
Partial Public Class clsSynchronize


    ''' <summary>
    ''' Filters, confirms and queues one synchronization run for szProfile; the only effects are
    ''' changes to the shared lists, the recorded items and the queue, and nothing is returned.
    ''' </summary>
    Private Function confirmDataTransfer()
        ' One dialog is reused for every question; after ShowDialog its m_iAction holds the
        ' answer. Answer 0 keeps the item, 1 drops it, 4 drops it and every later item in that
        ' pass, and 3 stops further questions in that pass.
        Dim frmCustom As New frmCustomMsgbox

        Dim bForDelete As Boolean

        ' Check if folder deletion is required before continuing.
        Dim iFtActionDelRemote As Integer
        Dim iFtActionDelLoc As Integer
        Dim iFdActionDelRemote As Integer
        Dim iFdActionDelLoc As Integer
        ' Each flag holds the last answer for one pass: iFtActionDelRemote for new remote folders,
        ' iFdActionDelLoc for new local folders, iFtActionDelLoc for upload files and
        ' iFdActionDelRemote for download files.
        iFtActionDelRemote = -1
        iFtActionDelLoc = -1
        iFdActionDelRemote = -1
        iFdActionDelLoc = -1


        ' The filters run before any question so excluded items are never offered; the association
        ' rules come last and see the already-filtered lists.
        checkForIncludeExtensions()
        checkForLocalIgnoreList()
        checkForRemoteIgnoreList()
        applyAssociationRules()

        ' A flag value of 3 makes its pass skip the dialog for every item; with these presets the
        ' answer handling below only takes effect if a flag holds another value.
        iFtActionDelRemote = 3
        iFdActionDelLoc = 3
        iFtActionDelLoc = 3
        iFdActionDelRemote = 3
        Dim j As Integer
        Dim i As Integer
        Dim szTemp As String
        Dim szTempInner As String
        Dim szTempFol As String
        Dim szTempReplace As String
        Dim fInfo As FileInfo
        Dim iFileSize As Long
        Dim iFileSizeRep As Long
        Dim iFileSizeReplace As Long
        ' Check for folder deletion
        ' Locally to remote.
        For i = 0 To arLstRemoteDirsToCreate.Count - 1
            ' A For loop evaluates its upper bound once, so this guard stops the index running
            ' past a list that has become shorter.
            If i >= arLstRemoteDirsToCreate.Count Then
                Exit For
            End If
            ' "-1" marks a dropped entry; entries are overwritten rather than removed so the
            ' indexes i and j, and the cancel helpers' loops, stay valid.
            If arLstRemoteDirsToCreate(i) <> "-1" Then
                szTemp = arLstRemoteDirsToCreate(i)
                szTempFol = Nothing
                ' Searches the earlier entries for a parent of this folder, which relies on
                ' parents being listed before their children. For example, with "/site/a" at index
                ' 0 and "/site/a/b" at index 1, the check at i = 1 finds index 0, so no question
                ' is asked for the child.
                For j = (i - 1) To 0 Step -1
                    If j < 0 Then
                        Exit For
                    End If
                    szTempFol = arLstRemoteDirsToCreate(j)
                    ' Appending "/" keeps a sibling such as "/site/ab" from being taken as a child
                    ' of "/site/a"; the comparison ignores case.
                    If szTemp.ToLower().StartsWith(szTempFol.ToLower() + "/") Then
                        Exit For
                    Else
                        szTempFol = Nothing
                    End If
                Next
                ' Only folders with no earlier parent reach a question; a child follows its
                ' parent, because cancelUploadFolder drops the whole subtree.
                If szTempFol = Nothing Then
                    ' Folder upload action 14 asks about deleting the folder and 16 asks about
                    ' uploading it; any other value asks nothing.
                    If m_iFolderUploadAction = 14 Then
                        If m_szRemoteRootFolder <> "/" Then
                            ' Maps the remote path to a local one for display. With remote root
                            ' "/site" and local root "C:\data", "/site/a/b" becomes "a/b" after
                            ' the root and its slash, then "C:\data\a/b", and after the replace
                            ' "C:\data\a\b". With root "/", only the leading slash is cut.
                            szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder))
                        End If
                        szTemp = szTemp.Replace("/", "\")
                        If iFtActionDelRemote <> 3 Then
                            frmCustom.setParamaters("Do you want to Delete folder : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFtActionDelRemote = frmCustom.m_iAction
                            If iFtActionDelRemote = 0 Then

                            ElseIf iFtActionDelRemote = 1 Then
                                ' szTemp now holds the local display path, so the raw remote entry
                                ' is reloaded because cancelUploadFolder compares against
                                ' remote-form entries.
                                szTemp = arLstRemoteDirsToCreate(i)
                                cancelUploadFolder(szTemp)
                            ElseIf iFtActionDelRemote = 4 Then
                                ' Drops this folder and every later folder entry, with their
                                ' files, then ends the pass so no further questions are asked.
                                For j = i To arLstRemoteDirsToCreate.Count - 1
                                    szTemp = arLstRemoteDirsToCreate(j)
                                    cancelUploadFolder(szTemp)
                                Next
                                Exit For
                            End If
                        ElseIf iFtActionDelRemote = 3 Then

                        End If
                    ElseIf m_iFolderUploadAction = 16 Then
                        If m_szRemoteRootFolder <> "/" Then
                            szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder) + 1)
                        Else
                            szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder))
                        End If
                        szTemp = szTemp.Replace("/", "\")
                        If iFtActionDelRemote <> 3 Then
                            ' Same handling as the delete question above; only the wording
                            ' differs, and answers 1 and 4 drop the folder from the upload.
                            frmCustom.setParamaters("Do you want to Upload folder : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFtActionDelRemote = frmCustom.m_iAction
                            If iFtActionDelRemote = 0 Then

                            ElseIf iFtActionDelRemote = 1 Then
                                szTemp = arLstRemoteDirsToCreate(i)
                                cancelUploadFolder(szTemp)
                            ElseIf iFtActionDelRemote = 4 Then
                                For j = i To arLstRemoteDirsToCreate.Count - 1
                                    szTemp = arLstRemoteDirsToCreate(j)
                                    cancelUploadFolder(szTemp)
                                Next
                                Exit For
                            End If
                        ElseIf iFtActionDelRemote = 3 Then

                        End If
                    End If
                End If
            End If
        Next
        ' Remote to local.
        For i = 0 To arLstLocalDirsToCreate.Count - 1
            ' Same bound guard as in the upload pass.
            If i >= arLstLocalDirsToCreate.Count Then
                Exit For
            End If
            ' Mirror of the upload folder pass for folders to create locally, with the same
            ' parent-first search and "-1" marking.
            If arLstLocalDirsToCreate(i) <> "-1" Then
                szTemp = arLstLocalDirsToCreate(i)
                szTempFol = Nothing
                For j = (i - 1) To 0 Step -1
                    If j < 0 Then
                        Exit For
                    End If
                    szTempFol = arLstLocalDirsToCreate(j)
                    If szTemp.ToLower().StartsWith(szTempFol.ToLower() + "/") Then
                        Exit For
                    Else
                        szTempFol = Nothing
                    End If
                Next
                If szTempFol = Nothing Then
                    ' Folder download action 10 asks about deletion and 12 about downloading.
                    If m_iFolderDownloadAction = 10 Then
                        If iFdActionDelLoc <> 3 Then
                            ' Shown with "/" separators, which is also the separator the parent
                            ' check and cancelDownloadFolder test for.
                            szTemp = szTemp.Replace("\", "/")
                            frmCustom.setParamaters("Do you want to Delete folder : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFdActionDelLoc = frmCustom.m_iAction
                            If iFdActionDelLoc = 0 Then

                            ElseIf iFdActionDelLoc = 1 Then
                                cancelDownloadFolder(szTemp)
                            ElseIf iFdActionDelLoc = 4 Then
                                ' Answer 4 drops this and every later local folder, with their
                                ' download files, and ends the pass.
                                For j = i To arLstLocalDirsToCreate.Count - 1
                                    szTemp = arLstLocalDirsToCreate(j)
                                    cancelDownloadFolder(szTemp)
                                Next
                                Exit For
                            End If
                        ElseIf iFdActionDelLoc = 3 Then

                        End If
                    ElseIf m_iFolderDownloadAction = 12 Then
                        szTemp = szTemp.Replace("\", "/")
                        If iFdActionDelLoc <> 3 Then
                            frmCustom.setParamaters("Do you want to Download folder : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFdActionDelLoc = frmCustom.m_iAction
                            If iFdActionDelLoc = 0 Then

                            ElseIf iFdActionDelLoc = 1 Then
                                ' The raw list entry is passed, so cancelDownloadFolder compares
                                ' the exact stored text.
                                szTemp = arLstLocalDirsToCreate(i)
                                cancelDownloadFolder(szTemp)
                            ElseIf iFdActionDelLoc = 4 Then
                                For j = i To arLstLocalDirsToCreate.Count - 1
                                    szTemp = arLstLocalDirsToCreate(j)
                                    cancelDownloadFolder(szTemp)
                                Next
                                Exit For
                            End If
                        ElseIf iFdActionDelLoc = 3 Then

                        End If
                    End If
                End If
            End If
        Next

        ' Check for file deletion
        ' Local to Remote
        For i = 0 To arLstUploadFiles.Count - 1
            If i >= arLstUploadFiles.Count Then
                Exit For
            End If
            ' Upload file entries are in remote form and use the same "-1" marker as the folder
            ' lists.
            If arLstUploadFiles(i) <> "-1" Then
                szTemp = arLstUploadFiles(i)
                szTempFol = Nothing
                ' Unlike the folder passes, every folder entry is checked, not just earlier ones.
                ' A file under a folder that is still to be created is never asked about, because
                ' its folder's answer already decides it.
                For j = 0 To arLstRemoteDirsToCreate.Count - 1
                    szTempFol = arLstRemoteDirsToCreate(j)
                    If szTemp.ToLower().StartsWith(szTempFol.ToLower() + "/") Then
                        Exit For
                    Else
                        szTempFol = Nothing
                    End If
                Next
                If szTempFol = Nothing Then
                    ' Same remote-to-local mapping as the folder pass, so the question names the
                    ' local file.
                    If m_szRemoteRootFolder <> "/" Then
                        szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder) + 1)
                    Else
                        szTemp = m_szLocalRootFolder & "\" & szTemp.Substring(Len(m_szRemoteRootFolder))
                    End If
                    szTemp = szTemp.Replace("/", "\")
                    ' File upload action 6 asks about deleting and 2 about uploading; only the
                    ' question wording differs between the two branches.
                    If m_iFileUploadAction = 6 Then
                        If iFtActionDelLoc <> 3 Then
                            frmCustom.setParamaters("Do you want to Delete file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFtActionDelLoc = frmCustom.m_iAction
                            If iFtActionDelLoc = 0 Then

                            ElseIf iFtActionDelLoc = 1 Then
                                ' Answer 1 marks just this entry; the loop carries on with the
                                ' next file.
                                szTemp = arLstUploadFiles(i)
                                arLstUploadFiles(i) = "-1"
                            ElseIf iFtActionDelLoc = 4 Then
                                ' Answer 4 marks this and all later upload files as dropped, then
                                ' leaves the pass.
                                For j = i To arLstUploadFiles.Count - 1
                                    arLstUploadFiles(j) = "-1"
                                Next
                                Exit For
                            End If
                        ElseIf iFtActionDelLoc = 3 Then

                        End If
                    ElseIf m_iFileUploadAction = 2 Then


                        If iFtActionDelLoc <> 3 Then
                            frmCustom.setParamaters("Do you want to Upload file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFtActionDelLoc = frmCustom.m_iAction
                            If iFtActionDelLoc = 0 Then
                            ElseIf iFtActionDelLoc = 1 Then
                                szTemp = arLstUploadFiles(i)
                                arLstUploadFiles(i) = "-1"

                            ElseIf iFtActionDelLoc = 4 Then
                                For j = i To arLstUploadFiles.Count - 1
                                    arLstUploadFiles(j) = "-1"
                                Next
                                Exit For
                            End If
                        ElseIf iFtActionDelLoc = 3 Then
                        End If

                    End If
                End If
            End If
        Next
        ' Remote to local.
        For i = 0 To arLstDownloadFiles.Count - 1
            If i >= arLstDownloadFiles.Count Then
                Exit For
            End If
            ' Download file entries carry a "*size" suffix and may start with "*"; the question
            ' shows the entry with only its separators changed.
            If arLstDownloadFiles(i) <> "-1" Then
                szTemp = arLstDownloadFiles(i)
                szTempFol = Nothing
                ' As in the upload file pass, a file under any new local folder is settled by that
                ' folder's answer and is skipped here.
                For j = 0 To arLstLocalDirsToCreate.Count - 1
                    szTempFol = arLstLocalDirsToCreate(j)
                    If szTemp.ToLower().StartsWith(szTempFol.ToLower() + "/") Then
                        Exit For
                    Else
                        szTempFol = Nothing
                    End If
                Next
                If szTempFol = Nothing Then
                    ' File download action 8 asks about deleting the remote file and 4 about
                    ' downloading it.
                    If m_iFileDownloadAction = 8 Then      'Delete remote file
                        If iFdActionDelRemote <> 3 Then
                            szTemp = szTemp.Replace("\", "/")
                            frmCustom.setParamaters("Do you want to Delete file :", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFdActionDelRemote = frmCustom.m_iAction
                            If iFdActionDelRemote = 0 Then
                            ElseIf iFdActionDelRemote = 1 Then
                                szTemp = arLstDownloadFiles(i)
                                arLstDownloadFiles(i) = "-1"
                            ElseIf iFdActionDelRemote = 4 Then
                                ' Answer 4 drops this and every later download file and ends the
                                ' pass.
                                For j = i To arLstDownloadFiles.Count - 1
                                    arLstDownloadFiles(j) = "-1"
                                Next
                                Exit For
                            End If
                        ElseIf iFdActionDelRemote = 3 Then

                        End If
                    ElseIf m_iFileDownloadAction = 4 Then

                        szTemp = szTemp.Replace("\", "/")
                        If iFdActionDelRemote <> 3 Then
                            frmCustom.setParamaters("Do you want to Download file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                            frmCustom.ShowDialog()
                            iFdActionDelRemote = frmCustom.m_iAction
                            If iFdActionDelRemote = 0 Then

                            ElseIf iFdActionDelRemote = 1 Then
                                szTemp = arLstDownloadFiles(i)
                                arLstDownloadFiles(i) = "-1"

                            ElseIf iFdActionDelRemote = 4 Then
                                For j = i To arLstDownloadFiles.Count - 1
                                    arLstDownloadFiles(j) = "-1"
                                Next
                                Exit For
                            End If
                        ElseIf iFdActionDelRemote = 3 Then

                        End If

                    End If
                End If
            End If
        Next
        ' ChoiceUpload is one answer shared by the whole replace-upload pass. Once it is 3 the
        ' remaining items are kept without asking; once it is 4 each remaining item is removed
        ' without asking.
        Dim ChoiceUpload As Integer
        i = 0
        ChoiceUpload = -1

        ' A scheduled run presets 3, so no dialog appears and every replacement is kept.
        If m_bFromScheduler = True Then
            ChoiceUpload = 3
        End If
        'Replacing
        If m_iReplaceUploadAction = 0 And m_ilsize = 0 Then
            arLstReplaceUpload.Clear()
        End If
        i = 0
        ' Do While re-reads Count on every check, which matters because RemoveAt shortens the list
        ' inside the loop.
        Do While i <= arLstReplaceUpload.Count - 1
            'If actionrule is 0 (global actions on) then iReplace (m_ireplaceupload) action is 2 , Overwrite or 6 Delete local file.
            'Else iReplaceSize is 2(overwrite) ,6 (Delete local file)
            If m_actionrule = 0 Then
                ' For an action other than 2 or 6 the loop stops at the first item without asking,
                ' leaving the list whole for the queueing code below.
                If m_iReplaceUploadAction <> 2 And m_iReplaceUploadAction <> 6 Then
                    Exit Do
                End If
            Else
                If m_ilsize <> 2 And m_ilsize <> 6 Then
                    Exit Do
                End If
            End If

            szTemp = arLstReplaceUpload(i)

            ' Convert the Local path to a remote path.
            szTempReplace = m_szRemoteRootFolder & "\" & szTemp.Substring(Len(m_szLocalRootFolder) + 1)
            ' Turns the local path into a remote one. With local root "C:\data", remote root
            ' "/site" and entry "C:\data\a\b.txt", the result is "/site\a\b.txt" and then
            ' "/site/a/b.txt". With remote root "/" the first step gives "//a/b.txt", which the
            ' "//" replace reduces to "/a/b.txt".
            szTempReplace = szTempReplace.Replace("\", "/")
            szTempReplace = szTempReplace.Replace("//", "/")
            ' Picks the question from the per-rule action m_ilsize when rule 1 is in force and
            ' m_ilsize is set, otherwise from m_iReplaceUploadAction. Replace shows the remote
            ' target and Delete shows the local file.
            If (m_ilsize <> 0) And m_actionrule = 1 Then
                Select Case m_ilsize

                    Case 2
                        frmCustom.setParamaters("Do you want to Replace file : ", szTempReplace, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                    Case 6 ' Delete local file
                        frmCustom.setParamaters("Do you want to Delete file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))

                End Select
            Else
                If m_iReplaceUploadAction <> 0 Then
                    Select Case m_iReplaceUploadAction
                        Case 2
                            frmCustom.setParamaters("Do you want to Replace file : ", szTempReplace, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                        Case 6 ' Delete local file
                            frmCustom.setParamaters("Do you want to Delete file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))

                    End Select
                End If
            End If

            ' The dialog is shown only until an answer of 3 or 4 makes the choice stick for the
            ' rest of the pass.
            If ChoiceUpload <> 3 And ChoiceUpload <> 4 Then
                frmCustom.ShowDialog()
                ChoiceUpload = frmCustom.m_iAction
            End If
            If ChoiceUpload = 1 Or ChoiceUpload = 4 Then
                ' After RemoveAt the next item moves into slot i; the decrement followed by the
                ' increment below makes the loop read that same slot again.
                arLstReplaceUpload.RemoveAt(i)
                i = i - 1
            End If
            i = i + 1
        Loop

        ' Answers from the upload pass do not carry over. A scheduled run presets 3 again for
        ' the download pass.
        ChoiceUpload = -1
        If m_bFromScheduler = True Then
            ChoiceUpload = 3
        End If
        'Replacing
        If m_iReplaceDownloadAction = 0 And m_irsize = 0 Then
            arLstReplaceDownload.Clear()
        End If
        i = 0
        Do While i <= arLstReplaceDownload.Count - 1
            If m_actionrule = 0 Then
                ' Only actions 4 (replace) and 8 (delete) lead to questions; any other value ends
                ' the loop with the list intact.
                If m_iReplaceDownloadAction <> 4 And m_iReplaceDownloadAction <> 8 Then
                    Exit Do
                End If
            Else
                If m_irsize <> 4 And m_irsize <> 8 Then
                    Exit Do
                End If
            End If

            szTemp = arLstReplaceDownload(i)
            ' Remove the file size information from the file name.
            szTempReplace = szTemp.Substring(0, szTemp.IndexOf("*"))
            ' Entries look like "remotepath*size". For "/site/a.txt*2048", szTempReplace is
            ' "/site/a.txt", and with local root "C:\data" szTemp becomes "C:\data\a.txt".
            If m_szRemoteRootFolder <> "/" Then
                szTemp = m_szLocalRootFolder & "\" & szTempReplace.Substring(Len(m_szRemoteRootFolder) + 1)
            Else
                szTemp = m_szLocalRootFolder & "\" & szTempReplace.Substring(Len(m_szRemoteRootFolder))
            End If
            szTemp = szTemp.Replace("/", "\")
            ' Replace names the local file that would be overwritten, and Delete names the remote
            ' file.
            If m_actionrule = 0 Then
                Select Case m_iReplaceDownloadAction
                    Case 4
                        frmCustom.setParamaters("Do you want to Replace file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                    Case 8
                        frmCustom.setParamaters("Do you want to Delete file : ", szTempReplace, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))

                End Select
            ElseIf m_actionrule = 1 Then
                Select Case m_irsize
                    Case 4
                        frmCustom.setParamaters("Do you want to Replace file : ", szTemp, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))
                    Case 8
                        frmCustom.setParamaters("Do you want to Delete file : ", szTempReplace, "Synchronization for " & AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))

                End Select
            End If

            ' Same sticky-answer rule as the upload pass: 3 keeps and 4 removes the rest without
            ' asking.
            If ChoiceUpload <> 3 And ChoiceUpload <> 4 Then
                frmCustom.ShowDialog()
                ChoiceUpload = frmCustom.m_iAction
            End If
            If ChoiceUpload = 1 Or ChoiceUpload = 4 Then
                arLstReplaceDownload.RemoveAt(i)
                i = i - 1
            End If
            i = i + 1
        Loop

        ' These run only after every answer is in, so they work on the confirmed lists.
        separateoutFilesForTransfer()

        getDownlodableFileSizes()

        ' Opened before the writeSynchrItem calls below and closed at fnCloseSyncronizationFiles,
        ' once the folder and file loops have finished; the replacement lists are not written in
        ' between.
        fnInitializeSyncronizationFiles()

        Dim arrUploadFile As New ArrayList
        Dim arrDownLoadFile As New ArrayList
        Dim arrRepUploadFile As New ArrayList
        Dim arrRepDownLoadFile As New ArrayList
        Dim bSkip As Boolean
        Dim bForRemoteDelete As Boolean

        For i = 0 To arLstLocalDirsToCreate.Count - 1
            szTempInner = arLstLocalDirsToCreate(i)
            If szTempInner <> "-1" Then
                ' Each surviving entry is passed to writeSynchrItem with the profile name plus a
                ' two-letter tag: DD for local folders, UD for remote folders, UF for upload files
                ' and DF for download files.
                writeSynchrItem(szProfile & "DD", szTempInner)
                szTempInner = szTempInner.Replace("\", "/")
            End If
        Next
        For i = 0 To arLstRemoteDirsToCreate.Count - 1
            szTempInner = arLstRemoteDirsToCreate(i)
            If szTempInner <> "-1" Then
                writeSynchrItem(szProfile & "UD", szTempInner)

                If m_szRemoteRootFolder <> "/" Then
                    szTempInner = m_szLocalRootFolder & "\" & szTempInner.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    szTempInner = m_szLocalRootFolder & "\" & szTempInner.Substring(Len(m_szRemoteRootFolder))
                End If
                szTempInner = szTempInner.Replace("/", "\")

            End If
        Next
        ' Total upload bytes: every entry that is not "-1" adds to it, whether or not it is
        ' queued.
        lTotalUpload = 0
        For i = 0 To arLstUploadFiles.Count - 1
            szTempInner = arLstUploadFiles(i)
            bSkip = False
            bForDelete = False
            If szTempInner <> "-1" Then
                writeSynchrItem(szProfile & "UF", szTempInner)
                ' A leading "*" is stripped from the entry and put back only when the file upload
                ' action is 18. An entry without "*" is queued only when the folder upload action
                ' is 15 or 16.
                If szTempInner.StartsWith("*") Then
                    szTempInner = szTempInner.Substring(1)
                    If m_iFileUploadAction = 18 Then
                        bForDelete = True
                    End If

                Else
                    If m_iFolderUploadAction = 16 Or m_iFolderUploadAction = 15 Then
                        bSkip = False
                    Else
                        bSkip = True
                    End If
                End If

                ' Maps the remote-form entry to its local file, as in the earlier passes, so its
                ' size can be read from disk.
                If m_szRemoteRootFolder <> "/" Then
                    szTempInner = m_szLocalRootFolder & "\" & szTempInner.Substring(Len(m_szRemoteRootFolder) + 1)
                Else
                    szTempInner = m_szLocalRootFolder & "\" & szTempInner.Substring(Len(m_szRemoteRootFolder))
                End If

                fInfo = New FileInfo(szTempInner)
                ' A file that is not on disk adds 1 instead of stopping the run.
                Try
                    iFileSize = fInfo.Length
                    lTotalUpload = lTotalUpload + iFileSize
                Catch ex As FileNotFoundException
                    lTotalUpload = lTotalUpload + 1
                End Try
                szTempInner = szTempInner.Replace("/", "\")
                If bSkip = False Then
                    If bForDelete = True Then
                        arrUploadFile.Add("*" & szTempInner)
                    Else
                        arrUploadFile.Add(szTempInner)
                    End If

                End If
            End If
        Next
        lTotalDownLoad = 0
        For i = 0 To arLstDownloadFiles.Count - 1
            szTempInner = arLstDownloadFiles(i)
            bSkip = False
            bForRemoteDelete = False
            If szTempInner <> "-1" Then
                writeSynchrItem(szProfile & "DF", szTempInner)
                iFileSizeRep = CLng(Val(szTempInner.Substring(szTempInner.LastIndexOf("*") + 1)))
                lTotalDownLoad = lTotalDownLoad + iFileSizeRep
                If szTempInner.StartsWith("*") Then
                    szTempInner = szTempInner.Substring(1)
                    If m_iFileDownloadAction = 17 Then
                        bForRemoteDelete = True
                    End If
                Else
                    ' An entry without a leading "*" is queued only when the folder download
                    ' action is 11 or 12.
                    If m_iFolderDownloadAction = 12 Or m_iFolderDownloadAction = 11 Then
                        bSkip = False
                    Else
                        bSkip = True
                    End If
                End If
                szTempInner = szTempInner.Substring(0, szTempInner.IndexOf("*"))
                szTempInner = szTempInner.Replace("\", "/")
                If bSkip = False Then
                    If bForRemoteDelete = True Then
                        arrDownLoadFile.Add("*" & szTempInner)
                    Else
                        arrDownLoadFile.Add(szTempInner)
                    End If
                End If
            End If
        Next
        fnCloseSyncronizationFiles()
        For i = 0 To arLstReplaceUpload.Count - 1
            ' Replacement uploads are local paths; FileLen reads each size from disk, so the file
            ' must exist at this point.
            lTotalUpload = lTotalUpload + FileLen(arLstReplaceUpload(i))
            ' A value of 18 in the action that matches the current rule puts "*" on every replacement upload.
            If (m_iReplaceUploadAction = 18 And m_actionrule = 0) Or (m_ilsize = 18 And m_actionrule = 1) Then
                'This is for "Synchronize with local delete option"
                arrRepUploadFile.Add("*" & arLstReplaceUpload(i))
            Else
                arrRepUploadFile.Add(arLstReplaceUpload(i))
            End If
        Next

        For i = 0 To arLstReplaceDownload.Count - 1
            szTempInner = arLstReplaceDownload(i)
            ' Same "path*size" split as at the download loop; the size goes into the total and
            ' only the path is queued.
            iFileSizeReplace = CLng(Val(szTempInner.Substring(szTempInner.LastIndexOf("*") + 1)))
            lTotalDownLoad = lTotalDownLoad + iFileSizeReplace
            szTempInner = szTempInner.Substring(0, szTempInner.IndexOf("*"))
            ' Action 17 under the current rule puts "*" on each replacement download, mirroring
            ' file download action 17.
            If (m_iReplaceDownloadAction = 17 And m_actionrule = 0) Or (m_irsize = 17 And m_actionrule = 1) Then
                arrRepDownLoadFile.Add("*" & szTempInner)
            Else
                arrRepDownLoadFile.Add(szTempInner)
            End If
        Next
        ' Emptied before any item of this run is queued, so they start each run empty.
        If (Not m_arrDeleteLocal Is Nothing) Then
            m_arrDeleteLocal.Clear()
        End If
        If (Not m_arrDeleteRemote Is Nothing) Then
            m_arrDeleteRemote.Clear()
        End If

        ' File upload actions 1, 2 and 18 queue an upload, with 18 also adding the files to the
        ' local delete list; actions 5 and 6 queue local deletions instead.
        If m_iFileUploadAction = 2 Or m_iFileUploadAction = 1 Or m_iFileUploadAction = 18 Then
            m_oMainSynchThread.AddItemsToQueue(szProfile, arrUploadFile, "Upload", 1)
            If (m_iFileUploadAction = 18) Then
                AddToLocalDeleteList(arrUploadFile)
            End If
        ElseIf m_iFileUploadAction = 6 Or m_iFileUploadAction = 5 Then
            m_oMainSynchThread.AddItemsToQueue(szProfile, arrUploadFile, "Delete local file", 1)
            AddToLocalDeleteList(arrUploadFile)
        End If

        ' File download actions 3, 4 and 17 queue a download, with 17 also adding the files to the
        ' remote delete list; actions 7 and 8 queue remote deletions.
        If m_iFileDownloadAction = 4 Or m_iFileDownloadAction = 3 Or m_iFileDownloadAction = 17 Then
            m_oMainSynchThread.AddItemsToQueue(szProfile, arrDownLoadFile, "Download", 2)

            If (m_iFileDownloadAction = 17) Then
                AddToRemoteDeleteList(arrDownLoadFile)
            End If
        ElseIf m_iFileDownloadAction = 8 Or m_iFileDownloadAction = 7 Then
            m_oMainSynchThread.AddItemsToQueue(szProfile, arrDownLoadFile, "Delete remote file", 2)
            AddToRemoteDeleteList(arrDownLoadFile)
        End If
        If m_iFolderUploadAction = 16 Or m_iFolderUploadAction = 15 Then
        ElseIf m_iFolderUploadAction = 14 Or m_iFolderUploadAction = 13 Then
        End If
        If m_iFolderDownloadAction = 12 Or m_iFolderDownloadAction = 11 Then
        ElseIf m_iFolderDownloadAction = 10 Or m_iFolderDownloadAction = 9 Then
        End If
        ' If action rule is Global action only then show according to replace uplaod & download for files only 
        If m_actionrule = 0 Then
            ' Under rule 0 the global replace actions decide how replacements are queued, using
            ' the same codes as the file actions; any other rule value queues none from this
            ' block.
            If m_iReplaceUploadAction = 2 Or m_iReplaceUploadAction = 1 Or m_iReplaceUploadAction = 18 Then

                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepUploadFile, "Upload", 10)
                If m_iReplaceUploadAction = 18 Then
                    AddToLocalDeleteList(arrRepUploadFile)
                End If
            ElseIf m_iReplaceUploadAction = 6 Or m_iReplaceUploadAction = 5 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepUploadFile, "Delete local file", 10)
                AddToLocalDeleteList(arrRepUploadFile)
            End If

            If m_iReplaceDownloadAction = 4 Or m_iReplaceDownloadAction = 3 Or m_iReplaceDownloadAction = 17 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepDownLoadFile, "Download", 20)
                If m_iReplaceDownloadAction = 17 Then

                    AddToRemoteDeleteList(arrRepDownLoadFile)
                End If
            ElseIf m_iReplaceDownloadAction = 8 Or m_iReplaceDownloadAction = 7 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepDownLoadFile, "Delete remote file", 20)
                AddToRemoteDeleteList(arrRepDownLoadFile)
            End If
        End If
        ' Under rule 1 the per-rule values m_ilsize and m_irsize take the place of the global
        ' actions, with the same codes and their own last argument to AddItemsToQueue.
        If m_actionrule = 1 Then
            If m_ilsize = 2 Or m_ilsize = 1 Or m_ilsize = 18 Then

                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepUploadFile, "Upload", 11)
                If m_ilsize = 18 Then
                    AddToLocalDeleteList(arrRepUploadFile)
                End If
            ElseIf m_ilsize = 6 Or m_ilsize = 5 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepUploadFile, "Delete local file", 11)
                AddToLocalDeleteList(arrRepUploadFile)
            End If

            If m_irsize = 4 Or m_irsize = 3 Or m_irsize = 17 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepDownLoadFile, "Download", 21)
                If m_irsize = 17 Then

                    AddToRemoteDeleteList(arrRepDownLoadFile)
                End If
            ElseIf m_irsize = 8 Or m_irsize = 7 Then
                m_oMainSynchThread.AddItemsToQueue(szProfile, arrRepDownLoadFile, "Delete remote file", 21)

                AddToRemoteDeleteList(arrRepDownLoadFile)
            End If
        End If
        arrUploadFile.Clear()
        arrDownLoadFile.Clear()
        arrRepUploadFile.Clear()
        arrRepDownLoadFile.Clear()
    End Function
    ''' <summary>
    ''' Marks szFolderName, every folder below it in arLstRemoteDirsToCreate, and every upload file
    ''' below it as "-1", comparing case-insensitively; entries are overwritten, not removed, so
    ''' callers' indexes stay valid.
    ''' </summary>
    Private Function cancelUploadFolder(ByVal szFolderName As String)
        Dim i As Integer, szTemp As String
        For i = 0 To arLstRemoteDirsToCreate.Count - 1
            If i > arLstRemoteDirsToCreate.Count - 1 Then
                Exit For
            End If
            szTemp = arLstRemoteDirsToCreate(i)
            ' The "/" suffix limits matches to real descendants. Cancelling "/site/a" marks
            ' "/site/a/b" but not "/site/ab"; the folder itself is caught by the equality test.
            If szTemp.ToLower().StartsWith(szFolderName.ToLower() + "/") Then
                arLstRemoteDirsToCreate(i) = "-1"
            ElseIf szTemp.ToLower() = szFolderName.ToLower() Then
                arLstRemoteDirsToCreate(i) = "-1"
            End If
        Next
        For i = 0 To arLstUploadFiles.Count - 1
            If i > arLstUploadFiles.Count - 1 Then
                Exit For
            End If
            szTemp = arLstUploadFiles(i)
            ' Files are matched only by the "/" prefix, since a file entry cannot equal the folder
            ' name itself.
            If szTemp.ToLower().StartsWith(szFolderName.ToLower() + "/") Then
                arLstUploadFiles(i) = "-1"
            End If
        Next
    End Function
    ''' <summary>
    ''' Download-side twin of cancelUploadFolder: marks the folder and its subtree in
    ''' arLstLocalDirsToCreate, and the download files below it, as "-1".
    ''' </summary>
    Private Function cancelDownloadFolder(ByVal szFolderName As String)
        Dim i As Integer, szTemp As String
        For i = 0 To arLstLocalDirsToCreate.Count - 1
            If i > arLstLocalDirsToCreate.Count - 1 Then
                Exit For
            End If
            szTemp = arLstLocalDirsToCreate(i)
            If szTemp.ToLower().StartsWith(szFolderName.ToLower() + "/") Then
                arLstLocalDirsToCreate(i) = "-1"
            ElseIf szTemp.ToLower() = szFolderName.ToLower() Then
                arLstLocalDirsToCreate(i) = "-1"
            End If
        Next
        For i = 0 To arLstDownloadFiles.Count - 1
            If i > arLstDownloadFiles.Count - 1 Then
                Exit For
            End If
            szTemp = arLstDownloadFiles(i)
            ' Download entries still carry their "*size" suffix, which does not affect this prefix
            ' test.
            If szTemp.ToLower().StartsWith(szFolderName.ToLower() + "/") Then
                arLstDownloadFiles(i) = "-1"
            End If
        Next
    End Function
End Class
End Namespace
