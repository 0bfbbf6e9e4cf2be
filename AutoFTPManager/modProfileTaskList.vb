' Loads the automation profile file and the task file into growing arrays of clsProfileConflict
' and clsTaskInfo, reading each through cAsyncFile one decrypted line at a time. It also decides
' whether two profile records overlap. Both loaders keep retrying the open while it throws
' IOException, and they close the file on the way out. Profile loading fills the module-level
' objProfiles array, which is cleared at the start of each call. IsTwoProfileConflicting compares
' local folders first, then host, user and remote folder.
Option Strict Off
Option Explicit On
Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions.modProfile

Namespace AutoFTPManager
Module modProfileTaskList

    ''' <summary>
    ''' Result buffer for GetAutomationProfileList. Each call erases it, then fills it, and returns
    ''' this same array reference to the caller.
    ''' </summary>
    Private objProfiles() As clsProfileConflict

    ''' <summary>
    ''' A file that fails to open with IOException, other than a missing file, is retried without
    ''' limit, and every other exception goes to the outer handlers, so callers get Nothing rather
    ''' than an exception.
    ''' </summary>
    Public Function GetAutomationProfileList(ByVal sProfileFileName As String, ByVal sProfileFileSep As String) As clsProfileConflict()
        Dim objProfileFile As New cAsyncFile
        Try
            Dim i As Short
            Dim iFileNumber As Short

            Dim bFileOpened As Boolean
            Dim e As IOException

            Dim sInputString As String
            Dim sProfileSplit() As String

            Dim SplitStr() As String

            Dim objProf As New clsProfileConflict
            ' Clearing first means that a file whose count is zero returns Nothing, not the
            ' previous call's profiles.
            Erase objProfiles

            ' Keeps retrying the open for as long as it throws IOException; a missing file goes to
            ' the error dialog instead.
            Do Until bFileOpened = True
                Try
                    iFileNumber = CShort(FreeFile())
                    Call objProfileFile.Open(sProfileFileName, IO.FileMode.Open)
                    bFileOpened = True
                Catch ex As FileNotFoundException
                    Throw
                Catch ex As IOException
                    e = ex
                    bFileOpened = False
                End Try
            Loop

            ' The first decrypted line holds the profile count. Val turns a non-numeric line into
            ' 0, which skips the loop and returns Nothing. A count above the Short range makes
            ' CShort throw, which ends in the error dialog.
            sInputString = CryptString(objProfileFile.ReadLine, False)
            For i = 1 To CShort(Val(sInputString))

                sInputString = CryptString(objProfileFile.ReadLine, False)
                ' Index 30 is read, so each record needs at least 31 fields. A shorter line raises
                ' an index error that ends the whole load through the error dialog.
                sProfileSplit = Split(sInputString, sProfileFileSep)

                If objProf Is Nothing Then objProf = New clsProfileConflict

                objProf.m_sProfileName = sProfileSplit(1)
                objProf.m_sProfileDesc = sProfileSplit(30)
                ' The hostname is the profile name up to the first "(", so "host(2)" gives "host".
                ' A name with no "(" is used whole.
                SplitStr = Split(sProfileSplit(1), "(")
                If UBound(SplitStr) = 0 Then
                    objProf.m_sHostname = sProfileSplit(1)
                Else
                    objProf.m_sHostname = SplitStr(0)
                End If
                objProf.m_sUsername = sProfileSplit(2)
                objProf.m_sPassword = sProfileSplit(3)
                objProf.m_sLocalFolder = sProfileSplit(4)
                objProf.m_sRemoteFolder = sProfileSplit(5)

                ' Quick Connect profiles are recognised by their description and skipped, although
                ' a clsProfileConflict is still built for them.
                If AFMQuickConnectFunctions.modQuickConnect.isQuickConnectProfile(objProf.m_sProfileDesc) Then
                    ' Don't add Quick Connect profile to list.
                Else
                    If objProfiles Is Nothing Then
                        ReDim objProfiles(0)
                    Else
                        ' Both branches grow the array by one slot. Element 0 is filled first, and
                        ' each later profile goes into the new last slot.
                        If UBound(objProfiles) = 0 Then
                            ReDim Preserve objProfiles(1)
                        Else
                            ReDim Preserve objProfiles(UBound(objProfiles) + 1)
                        End If
                    End If

                    objProfiles(UBound(objProfiles)) = objProf

                End If
                ' Dropping the reference forces a new object at the top of the next pass, so
                ' entries already stored are not overwritten.
                objProf = Nothing
            Next i

            objProfileFile.Close()

            Return objProfiles

        Catch ex As Threading.ThreadAbortException
            ' ignore because its an expected exception
            If objProfileFile IsNot Nothing Then objProfileFile.Close()
            Return Nothing
        Catch ex As Exception
            ' close any open handles and display the error message
            If objProfileFile IsNot Nothing Then objProfileFile.Close()

            ' Any other failure, including a missing file rethrown from the open loop, is reported
            ' through frmSendError with Errn set to -1, and the function returns Nothing.
            Dim objSendError As New frmSendError
            With objSendError
                .FormNameForBug = "modProfileTaskList"
                .SubroutineNameForBug = "GetAutomationProfileList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            objSendError.ShowDialog()
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' This function has no Catch, so read or parse errors reach the caller after Finally closes
    ''' the file. It returns Nothing when the task file is absent or when no enabled task has a
    ''' launch.
    ''' </summary>
    Public Function GetEnabledTaskList() As clsTaskInfo()
        ' Returns list of enabled task.

        Dim bFileOpened As Boolean
        Dim e As IOException

        Dim FileNumber As Integer
        Dim objTaskInfo As clsTaskInfo
        Dim arrTasks() As clsTaskInfo
        Dim item As ListViewItem
        Dim sInputString As String
        Dim SplitTaskLine() As String
        Dim objTaskFile As New cAsyncFile
        item = New ListViewItem
        ' Dir returns an empty string when the file does not exist, and that case returns before
        ' the open retry loop.
        If Dir(g_sTaskFileName) = "" Then Return Nothing

        bFileOpened = False
        Do Until bFileOpened = True
            Try
                FileNumber = FreeFile()
                Call objTaskFile.Open(g_sTaskFileName, IO.FileMode.Open)
                bFileOpened = True
            Catch ex As IOException
                e = ex
                bFileOpened = False
            End Try
        Loop
        ' The first decrypted line is read and discarded. Task lines are then read until EOF
        ' rather than by a count.
        sInputString = CryptString(objTaskFile.ReadLine, False)


        Try
        Do Until objTaskFile.EOF()
            ' Input number of tasks.
            sInputString = CryptString(objTaskFile.ReadLine, False)


            ' Fields are "?"-separated: 0 is the task number, 1 the name, 2 the operation type, 3
            ' the enabled flag and 4 the schedule type. The positions of the date and time fields
            ' that follow depend on the schedule type.
            SplitTaskLine = Split(sInputString, "?")
            ' A Nothing line ends the loop. Split still returns a one-element array for it, so the
            ' Split call above does not fail first.
            If sInputString Is Nothing Then Exit Do
            ' With Option Strict Off, the field is compared numerically to 0, so "0" marks a
            ' disabled task that is left out. For operation type "2", the name is passed through
            ' GetRealBackUpLabel.
            If SplitTaskLine(3) <> 0 Then
                ' If task is enabled then find launch time.
                objTaskInfo = New clsTaskInfo With {.m_sTaskname = If(SplitTaskLine(2) <> "2", SplitTaskLine(1), modScheduler.GetRealBackUpLabel(SplitTaskLine(1))), .m_sOperationType = Val(SplitTaskLine(2)), .m_sTaskNumber = Val(SplitTaskLine(0))}


                ' The schedule type picks where the launch date and the two time fields sit. Type
                ' 1 uses fields 9 to 11, type 2 uses 6 to 8, types 3, 6 and 7 use 8 to 10, and
                ' types 4 and 5 use 7 to 9. The result is the date, a space, and the converted
                ' time with seconds removed.
                Select Case Val(SplitTaskLine(4))
                    Case 1
                        ' Only type 1 checks for the "NoLaunch" marker. It becomes "No Launch",
                        ' which is filtered out below.
                        If SplitTaskLine(9) <> "NoLaunch" Then
                            objTaskInfo.m_sFollowedLaunch = SplitTaskLine(9) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(10), SplitTaskLine(11)))
                        Else
                            objTaskInfo.m_sFollowedLaunch = "No Launch"
                        End If
                    Case 2 ' Weekly
                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(6) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(7), SplitTaskLine(8)))
                    Case 3 ' Monthly - 6th
                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(8) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(9), SplitTaskLine(10)))
                    Case 4 ' Every few days
                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(7) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(8), SplitTaskLine(9)))
                    Case 5 ' Every few days after certain hour

                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(7) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(8), SplitTaskLine(9)))

                    Case 6 ' On particular day(s) of the week

                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(8) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(9), SplitTaskLine(10)))

                    Case 7 ' On particular day(s) of the month

                        objTaskInfo.m_sFollowedLaunch = SplitTaskLine(8) & " " & frmScheduleManager.RemoveSSFromTime(frmScheduleManager.convert24hrNextLaunch(SplitTaskLine(9), SplitTaskLine(10)))
                End Select

                ' Lower-casing before the compare drops a task whose launch text is "No Launch" in
                ' any case. Every other task is appended one slot at a time, as in the profile
                ' loader.
                If String.Compare(objTaskInfo.m_sFollowedLaunch.ToLower(), "no launch") <> 0 Then
                    If arrTasks Is Nothing Then
                        ReDim arrTasks(0)
                    Else
                        If UBound(arrTasks) = 0 Then
                            ReDim Preserve arrTasks(1)
                        Else
                            ReDim Preserve arrTasks(UBound(arrTasks) + 1)
                        End If
                    End If

                    arrTasks(UBound(arrTasks)) = objTaskInfo
                End If

                objTaskInfo = Nothing
            Else
                ' don't display this Task

            End If
        Loop

        Finally
            ' Closes the file whether the loop ends at EOF, at a Nothing line, or by an exception.
            objTaskFile.Close()
        End Try
        Return arrTasks

    End Function
    ''' <summary>
    ''' Two profiles conflict when their local folders are equal or nested. They also conflict when
    ''' they share host and user and their remote folders are equal or judged nested by
    ''' IsRemoteFoldersConflicting.
    ''' </summary>
    Public Function IsTwoProfileConflicting(ByVal objProfileTask As udtProfileRec, ByVal objprofileCurrent As udtProfileRec) As Boolean
        If String.Compare(objProfileTask.m_sLocalFolder, objprofileCurrent.m_sLocalFolder) = 0 Then
            Return True
        ElseIf objProfileTask.m_sLocalFolder.StartsWith(objprofileCurrent.m_sLocalFolder & "\") Then
            Return True
        ElseIf objprofileCurrent.m_sLocalFolder.StartsWith(objProfileTask.m_sLocalFolder & "\") Then
            Return True
        Else
            ' comparing Remote folders

            If String.Compare(objProfileTask.m_sHostName, objprofileCurrent.m_sHostName) = 0 Then

                ' Remote folders are compared only when host and user name both match. A different
                ' host or user falls through to False.
                If objProfileTask.m_sUserName = objprofileCurrent.m_sUserName Then

                    ' Remote prefixes are checked without a separator. IsRemoteFoldersConflicting
                    ' receives the longer path first and the shorter second, and decides whether
                    ' one is really a subfolder of the other.
                    If String.Compare(objProfileTask.m_sRemoteFolder, objprofileCurrent.m_sRemoteFolder) = 0 Then
                        Return True
                    ElseIf objProfileTask.m_sRemoteFolder.StartsWith(objprofileCurrent.m_sRemoteFolder) Then
                        ' Remote Folder "/" will mk Sub Folder
                        Return modSynchronizeTree.IsRemoteFoldersConflicting(objProfileTask.m_sRemoteFolder, objprofileCurrent.m_sRemoteFolder)

                    ElseIf objprofileCurrent.m_sRemoteFolder.StartsWith(objProfileTask.m_sRemoteFolder) Then

                        Return modSynchronizeTree.IsRemoteFoldersConflicting(objprofileCurrent.m_sRemoteFolder, objProfileTask.m_sRemoteFolder)

                    Else
                        ' both different profile
                    End If
                Else
                    ' both different profile
                End If
            Else
                ' both different profile
            End If
        End If

        ' Reached when the local folders are unrelated and the host, user or remote folder tests
        ' do not return a result.
        Return False
    End Function
End Module
End Namespace
