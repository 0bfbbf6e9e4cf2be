' Runs scheduled synchronize, backup and cleanup jobs on worker threads and keeps two shared
' arrays about them: thdTasks holds the Thread objects and oThreadInfos holds one record per job,
' linked by thread name rather than by position. ThreadAdd appends to both arrays and starts the
' thread, whose body (CallSynchronize, CallBackup or CallCleanUP) reports its outcome through
' eThreadFinished; ThreadFinished or StopThread then drops the record and ReArrange compacts
' thdTasks to the threads still alive. CheckForConflicts and IsConflicting compare profile records
' for overlapping local folders, remote folders and hosts, using host addresses resolved once and
' cached by GetIpAddresses. StopThread holds g_ThreadRearrangeMutex while it edits the arrays, and
' GetIndexOfProfile and IsSchedulerThreadAbortRequested hold g_GetIndexofProfileMutex for their
' reads. Errors in most methods are shown to the user through frmSendError rather than rethrown.
Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions

Namespace AutoFTPManager
Public Class cThreading


    ''' <summary>
    ''' Raised by StopThread after the stopped job's record and thread have been removed, carrying
    ''' the profile name and the caller's state string.
    ''' </summary>
    Public Event eUpdateMainForm(ByVal sProfileName As String, ByVal sStateString As String)
    ''' <summary>
    ''' Raised by ThreadAdd once the new thread has started; for synchronize and cleanup the profile
    ''' argument has already been converted from description to name, for backup it is the value the
    ''' caller passed.
    ''' </summary>
    Public Event eTaskInvoked(ByVal sProfileName As String, ByVal iOperationType As Operations)
    Public Event eThreadAborted(ByVal sThreadName As String)
    ''' <summary>
    ''' Raised by the thread bodies on their own worker thread with that thread's name and a state
    ''' string: a SchedulerStates value as trimmed text, that value followed by "&lt;" and the
    ''' exception message, or the literal "2" after the job body.
    ''' </summary>
    Public Event eThreadFinished(ByVal sThreadName As String, ByVal sStateString As String)

    ''' <summary>
    ''' One record per started job. m_sThreadName is the key back into thdTasks, m_iTaskNumber is
    ''' the schedule task number or -1 once detached by UpdateTaskNumbers, and the two Long fields
    ''' hold the byte totals set by SetEstimDataTransf, both reset to 0 by ThreadAdd.
    ''' </summary>
    Public Structure udtThreadInfo
        Dim m_sThreadName As String
        Dim m_sProfileName As String
        Dim m_iOperation As Integer
        Dim m_iTaskNumber As Integer
        Dim m_lTotBytes As Long
        Dim m_lTotDone As Long
    End Structure

    ''' <summary>
    ''' Job records, grown by ThreadAdd and shrunk by StopThread and ThreadFinished; Nothing until
    ''' the first ThreadAdd.
    ''' </summary>
    Public oThreadInfos() As udtThreadInfo
    ''' <summary>
    ''' Worker threads. After any removal, positions here no longer line up with positions in
    ''' oThreadInfos, because this array is compacted to the threads still alive while oThreadInfos
    ''' drops exactly one record; match the two by thread name.
    ''' </summary>
    Public thdTasks() As Threading.Thread

    ''' <summary>
    ''' Wraps one resolved address so it can be stored in the hashtable; a missing key read back
    ''' through GetIPAddrOfProfile yields this structure with a Nothing address.
    ''' </summary>
    Private Structure udtIPAddrStruct
        Dim m_oIPAddress As System.Net.IPAddress
    End Structure

    ''' <summary>
    ''' Backing list of every address added to IPAddressHash, one slot appended per successful
    ''' lookup.
    ''' </summary>
    Private oIPAddressStruct() As udtIPAddrStruct
    ''' <summary>
    ''' Cache of resolved addresses keyed by profile name; filled only by GetIpAddresses and never
    ''' cleared in this class, so a profile keeps the address from its first successful lookup.
    ''' </summary>
    Private IPAddressHash As New Hashtable


    ''' <summary>
    ''' Returns True when a conflict is found. With "&lt;ALL&gt;" it first checks whether any
    ''' running profile name given by the caller is a regular, non-quick-connect profile, then
    ''' compares pairs of regular profiles by local folder nesting and, when they share a host or
    ''' resolved address, by user name and remote folders. Any other name is handed to
    ''' IsConflicting, which compares it only with jobs already in oThreadInfos.
    ''' </summary>
    Public Function CheckForConflicts(ByVal sProfileName As String, Optional ByVal sRunningProfileNames() As String _
                                              = Nothing) As Boolean
        Try
            Dim iCnt As Integer
            Dim iSubCnt As Integer
            Dim iNoOfProfiles As Integer
            Dim udtCheckProfile As udtProfileRec
            Dim udtProfile As udtProfileRec


            Dim sProfileArray() As String
            Dim sProfileName1() As String
            Dim sProfileName2() As String

            Dim iStartCnt As Integer
            Dim iEndCnt As Integer

            Dim sTempString As String
            Dim sTempString2 As String


            If sProfileName = "<ALL>" Then
                'Get the No Of Profiles
                iNoOfProfiles = GetProfilesCount()
                ' With no stored profiles there is nothing to compare, so no conflict.
                If iNoOfProfiles = 0 Then
                    Return False
                End If

                sProfileArray = GetProfileList()

                'check if RunningProfileNames is passed ALWAYS MUST BE BY SCHEDULER
                'refer to SynchronizeScheduled in modScheduler
                If Not sRunningProfileNames Is Nothing Then
                    If Not sProfileArray Is Nothing Then
                        ' Any running name that equals a non-quick-connect profile in the list
                        ' counts as a conflict at once, before any pairwise folder checks run.
                        For iStartCnt = 0 To sRunningProfileNames.Length - 1
                            For iSubCnt = 0 To sProfileArray.Length - 1
                                If Not sProfileArray(iSubCnt) Is Nothing And _
                                Not sRunningProfileNames(iStartCnt) Is Nothing Then
                                    If Not isQuickConnectProfile(GetProfileDescForName(sProfileArray(iSubCnt))) Then
                                        If sProfileArray(iSubCnt) = sRunningProfileNames(iStartCnt) Then
                                            Return True
                                        End If
                                    End If
                                End If
                            Next iSubCnt
                        Next iStartCnt
                    End If
                End If
                ' Resolves and caches host addresses for the listed profiles so AreIPAddressesSame
                ' can compare pairs below; a profile whose host fails to resolve has no entry and
                ' never matches by address.
                GetIpAddresses(sProfileArray)
                ' Each unordered pair is visited once, the inner index always above the outer, and
                ' quick-connect profiles are skipped on both sides. Records are fetched with
                ' ProfileRead by index while the quick-connect test uses the name at the same
                ' index of sProfileArray.
                For iCnt = LBound(sProfileArray) + 1 To UBound(sProfileArray)
                    If Not isQuickConnectProfile(GetProfileDescForName(sProfileArray(iCnt))) Then
                        udtProfile = ProfileRead(iCnt)
                        For iSubCnt = iCnt + 1 To iNoOfProfiles
                            If Not isQuickConnectProfile(GetProfileDescForName(sProfileArray(iSubCnt))) Then
                                udtCheckProfile = ProfileRead(iSubCnt)
                                'Compare the local folder of both the Profiles

                                If udtProfile.m_sLocalFolder = udtCheckProfile.m_sLocalFolder Or _
                                                          udtCheckProfile.m_sLocalFolder.IndexOf(udtProfile.m_sLocalFolder) > -1 Or _
                                                          udtProfile.m_sLocalFolder.IndexOf(udtCheckProfile.m_sLocalFolder) > -1 Then
                                    ' Nesting test: when one local folder contains the other, the
                                    ' text after the match is examined, and a remaining backslash
                                    ' means the longer path lies below the shorter. Example:
                                    ' "C:\Data" inside "C:\Data\Sub" leaves "\Sub", so True
                                    ' whatever the hosts are; "C:\Data" inside "C:\Data2" leaves
                                    ' "2" and is no conflict by this test.
                                    If udtCheckProfile.m_sLocalFolder.IndexOf(udtProfile.m_sLocalFolder) > -1 Then
                                        sTempString = udtCheckProfile.m_sLocalFolder.Substring( _
                                              udtCheckProfile.m_sLocalFolder.IndexOf( _
                                                udtProfile.m_sLocalFolder) + _
                                                    udtProfile.m_sLocalFolder.Length)
                                        If sTempString.IndexOf("\") > -1 Then
                                            Return True
                                        End If
                                    End If

                                    ' Same test with the roles swapped, for when the first
                                    ' profile's folder is the longer one.
                                    If udtProfile.m_sLocalFolder.IndexOf(udtCheckProfile.m_sLocalFolder) > -1 Then
                                        sTempString = udtProfile.m_sLocalFolder.Substring( _
                                             udtProfile.m_sLocalFolder.IndexOf( _
                                               udtCheckProfile.m_sLocalFolder) + _
                                                   udtCheckProfile.m_sLocalFolder.Length)
                                        If sTempString.IndexOf("\") > -1 Then
                                            Return True
                                        End If
                                    End If
                                End If

                                ' Only the text before the first "(" of each host name is
                                ' compared, so a host stored as "name(label)" matches "name"; if
                                ' the names differ, the cached resolved addresses may still match.
                                sProfileName1 = Split(udtCheckProfile.m_sHostName, "(")
                                sProfileName2 = Split(udtProfile.m_sHostName, "(")

                                If sProfileName1(LBound(sProfileName1)) = sProfileName2(LBound(sProfileName2)) Or _
                                     AreIPAddressesSame(sProfileArray(iCnt), sProfileArray(iSubCnt)) Then

                                    ' Logs the pair that shares a host, for diagnosis only.
                                    System.Diagnostics.Debug.WriteLine(udtCheckProfile.m_sHostName & ": " & _
                                            udtCheckProfile.m_sLocalFolder & _
                                                udtProfile.m_sHostName & ": " & udtProfile.m_sLocalFolder)

                                    'This means an easy Conflict
                                    If udtProfile.m_sUserName = udtCheckProfile.m_sUserName And _
                                        (udtProfile.m_sRemoteFolder = udtCheckProfile.m_sRemoteFolder Or _
                                         udtProfile.m_sRemoteFolder.IndexOf(udtCheckProfile.m_sRemoteFolder) > -1 Or _
                                          udtCheckProfile.m_sRemoteFolder.IndexOf(udtProfile.m_sRemoteFolder) > -1 Or _
                                            udtProfile.m_sLocalFolder.IndexOf(udtCheckProfile.m_sLocalFolder) > -1 Or _
                                             udtCheckProfile.m_sLocalFolder.IndexOf(udtProfile.m_sLocalFolder) > -1) Then
                                        'OK Conflict could be econdary check conflicting folder
                                        If udtProfile.m_sLocalFolder = udtCheckProfile.m_sLocalFolder Then
                                            ' Identical local folders pass the nesting test above
                                            ' with an empty remainder and no backslash, so they
                                            ' count as a conflict only here, where host and user
                                            ' also match.
                                            Return True
                                        End If
                                        If udtCheckProfile.m_sLocalFolder.IndexOf(udtProfile.m_sLocalFolder) > -1 Then
                                            sTempString2 = udtCheckProfile.m_sLocalFolder.Substring( _
                                                           udtCheckProfile.m_sLocalFolder.IndexOf( _
                                                            udtProfile.m_sLocalFolder) _
                                                            + udtProfile.m_sLocalFolder.Length)
                                            If sTempString2.IndexOf("\") > -1 Then
                                                Return True
                                            End If
                                        End If

                                        If udtProfile.m_sLocalFolder.IndexOf(udtCheckProfile.m_sLocalFolder) > -1 Then
                                            sTempString2 = udtProfile.m_sLocalFolder.Substring( _
                                                           udtProfile.m_sLocalFolder.IndexOf( _
                                                            udtCheckProfile.m_sLocalFolder) _
                                                            + udtCheckProfile.m_sLocalFolder.Length)
                                            If sTempString2.IndexOf("\") > -1 Then
                                                Return True
                                            End If
                                        End If

                                        ' Remote folders that are equal apart from letter case are
                                        ' a conflict.
                                        If String.Compare(udtProfile.m_sRemoteFolder.ToLower(), _
                                                           udtCheckProfile.m_sRemoteFolder.ToLower()) = 0 Then
                                            Return True
                                        End If

                                        ' A remote folder that only begins like the other one's
                                        ' is no clash, and later profile pairs are still examined.
                                        If udtProfile.m_sRemoteFolder.StartsWith(udtCheckProfile.m_sRemoteFolder) Then
                                            If IsRemoteFoldersConflicting(udtProfile.m_sRemoteFolder, _
                                                    udtCheckProfile.m_sRemoteFolder) Then Return True
                                        End If

                                        ' Checked in both directions because either remote folder
                                        ' may be the prefix of the other.
                                        If udtCheckProfile.m_sRemoteFolder.StartsWith(udtProfile.m_sRemoteFolder) Then
                                            If IsRemoteFoldersConflicting(udtCheckProfile.m_sRemoteFolder, _
                                                    udtProfile.m_sRemoteFolder) Then Return True
                                        End If

                                    End If
                                End If
                            End If
                        Next iSubCnt
                    End If
                Next iCnt
            End If

            ' Any other name skips the pairwise scan and is checked only against jobs that are
            ' already running.
            If sProfileName <> "<ALL>" Then
                Return IsConflicting(sProfileName)
            Else
                ' Reached when the "<ALL>" scan found nothing.
                Return False
            End If


        Catch exp As Exception
            ' The report dialog is modal on the calling thread; after it closes the function ends
            ' without a Return and so yields False, the Boolean default.
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "CheckForConflicts"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()

        End Try
    End Function

    ''' <summary>
    ''' Decides whether the given profile clashes with any job in oThreadInfos, in two passes: first
    ''' against jobs with the same profile name or the same resolved address, then against every
    ''' recorded job by local folder containment and by host, user and folders. Returns False when
    ''' nothing is running.
    ''' </summary>
    Public Function IsConflicting(ByVal sProfileName As String) As Boolean
        Try
            Dim iTemp As Integer
            Dim udtCheckProfile As udtProfileRec
            Dim udtProfile As udtProfileRec
            Dim sProfileList() As String = Nothing
            Dim sThreads() As String
            Dim sProfileName1() As String
            Dim sProfileName2() As String

            ' The record read here is reused by the second pass; the first pass reads it again for
            ' each match.
            udtProfile = ProfileRead(sProfileName)
            sProfileList = Nothing

            If Not oThreadInfos Is Nothing Then

                'Collect all profile names for which Auto Transfer is in Progress
                For iTemp = LBound(oThreadInfos) To UBound(oThreadInfos)
                    ' Each branch grows sThreads by exactly one slot: Nothing becomes length 1,
                    ' length 1 becomes 2, length n becomes n + 1, and the new last slot is then
                    ' filled.
                    If sThreads Is Nothing Then
                        ReDim sThreads(0)
                    ElseIf sThreads.Length = 1 Then
                        ReDim Preserve sThreads(1)
                    Else
                        ReDim Preserve sThreads(sThreads.Length)
                    End If
                    sThreads(UBound(sThreads)) = oThreadInfos(iTemp).m_sProfileName

                Next iTemp

            End If

            'Add the specified profilename as well
            If sThreads Is Nothing Then
                ReDim sThreads(0)
            ElseIf sThreads.Length = 1 Then
                ReDim Preserve sThreads(1)
            Else
                ReDim Preserve sThreads(sThreads.Length)
            End If
            ' The requested profile is appended last so GetIpAddresses resolves it together with
            ' the running ones.
            sThreads(UBound(sThreads)) = sProfileName


            ' Fills the address cache for every name in sThreads; AreIPAddressesSame below reads
            ' only that cache.
            GetIpAddresses(sThreads)

            If Not oThreadInfos Is Nothing Then

                'Check for conflicts for the specified profilename
                'by looping thru profile which are already invoked
                For iTemp = LBound(oThreadInfos) To UBound(oThreadInfos)
                    ' A running job matches when it is the same profile or its host resolved to
                    ' the same address; then the same user with the same remote folder, or the
                    ' same local folder for any user, is a conflict. A profile that is already
                    ' running matches itself by name here and its local folder equals itself.
                    If sProfileName = oThreadInfos(iTemp).m_sProfileName Or _
                       AreIPAddressesSame(sProfileName, oThreadInfos(iTemp).m_sProfileName) Then
                        udtProfile = ProfileRead(sProfileName)
                        udtCheckProfile = ProfileRead(oThreadInfos(iTemp).m_sProfileName)
                        If (udtCheckProfile.m_sUserName = udtProfile.m_sUserName And _
                                udtCheckProfile.m_sRemoteFolder = udtProfile.m_sRemoteFolder) Or _
                                udtCheckProfile.m_sLocalFolder = udtProfile.m_sLocalFolder Then
                            Return True
                        End If
                    End If
                Next iTemp

            End If

            ' With nothing running there is nothing more to compare.
            If oThreadInfos Is Nothing Then
                Return False
            End If
            'Collect all profile names for which Auto Transfer is in Progress
            For iTemp = LBound(oThreadInfos) To UBound(oThreadInfos)
                ' Rebuilds the list of running profile names with the same one-slot growth used
                ' above.
                If sProfileList Is Nothing Then
                    ReDim sProfileList(0)
                ElseIf sProfileList.Length = 1 Then
                    ReDim Preserve sProfileList(1)
                Else
                    ReDim Preserve sProfileList(sProfileList.Length)
                End If
                sProfileList(UBound(sProfileList)) = oThreadInfos(iTemp).m_sProfileName
            Next iTemp

            'Compare all the Profiles against the specified profile name
            'to check if conflict exists
            For iTemp = LBound(sProfileList) + 1 To UBound(sProfileList)
                ' In this pass any containment between the two local folders is a conflict, with
                ' no check of what follows the match and no check of host; for example "C:\Data"
                ' against "C:\Data2" returns True.
                udtCheckProfile = ProfileRead(sProfileList(iTemp))
                'Compare the local folder of both the Profiles
                If udtProfile.m_sLocalFolder = udtCheckProfile.m_sLocalFolder Or _
                                          udtCheckProfile.m_sLocalFolder.IndexOf(udtProfile.m_sLocalFolder) > -1 Or _
                                          udtProfile.m_sLocalFolder.IndexOf(udtCheckProfile.m_sLocalFolder) > -1 Then
                    Return True
                End If

                'Check if the host name is same and that the same user has selected 
                'to Upload to the same remote folder
                sProfileName1 = Split(udtCheckProfile.m_sHostName, "(")
                sProfileName2 = Split(udtProfile.m_sHostName, "(")
                ' Same host test as in CheckForConflicts, text before "(" or matching cached
                ' address; then the same user with an equal remote or local folder is a conflict.
                If sProfileName1(LBound(sProfileName1)) = sProfileName2(LBound(sProfileName2)) Or _
                    AreIPAddressesSame(sProfileName, sProfileList(iTemp)) Then
                    If udtProfile.m_sUserName = udtCheckProfile.m_sUserName And _
                                                (udtProfile.m_sRemoteFolder = udtCheckProfile.m_sRemoteFolder Or _
                                                 udtProfile.m_sLocalFolder = udtCheckProfile.m_sLocalFolder) Then
                        Return True
                    End If
                End If

            Next iTemp

            Return False


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "IsConflicting"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds thdTasks so it holds only threads that are still alive, in their original order.
    ''' With no argument every live thread is kept; with an index, the thread at that index is left
    ''' out even if alive, which is how StopThread drops the thread it is stopping. If no thread
    ''' qualifies, thdTasks ends as Nothing.
    ''' </summary>
    Public Sub ReArrange(Optional ByVal iThreadNumber As Integer = -1)
        Dim iCnt As Integer
        Dim thdLiveTasks As Threading.Thread()
        Try
            If iThreadNumber = -1 Then
                For iCnt = 0 To thdTasks.Length - 1
                    If thdTasks(iCnt).IsAlive Then
                        If Not thdTasks(iCnt) Is Thread.CurrentThread Then thdTasks(iCnt).Suspend()
                        If thdLiveTasks Is Nothing Then
                            ReDim thdLiveTasks(0)
                        ElseIf thdLiveTasks.Length = 1 Then
                            ReDim Preserve thdLiveTasks(1)
                        Else
                            ReDim Preserve thdLiveTasks(thdLiveTasks.Length)
                        End If
                        ' Appends the live thread as the new last slot, growing by one as
                        ' elsewhere in this class.
                        thdLiveTasks(thdLiveTasks.Length - 1) = thdTasks(iCnt)
                        ' Resume when the thread is suspended or still in SuspendRequested (a
                        ' sleeping or waiting thread). The calling thread is never suspended.
                        ' Resume on a thread that is not suspended throws, hence the local catch.
                        If (thdLiveTasks(thdLiveTasks.Length - 1).ThreadState And (Threading.ThreadState.Suspended Or Threading.ThreadState.SuspendRequested)) <> 0 Then
                            Try
                                thdLiveTasks(thdLiveTasks.Length - 1).Resume()
                            Catch exp As Exception
                                Debug.WriteLine("Error occurred in Thread ReArrange")
                            End Try
                        End If
                    End If
                Next iCnt

                ' The old array is replaced by a copy of the live ones, so surviving threads shift
                ' down past every removed one; live threads at 0 and 2 of three become 0 and 1.
                thdTasks = Nothing
                If Not thdLiveTasks Is Nothing Then
                    ReDim thdTasks(thdLiveTasks.Length - 1)
                    Array.Copy(thdLiveTasks, thdTasks, thdLiveTasks.Length)
                Else
                End If
            Else
                ' Same compaction, but the thread at iThreadNumber is neither suspended nor kept.
                For iCnt = 0 To thdTasks.Length - 1
                    If thdTasks(iCnt).IsAlive And Not iCnt = iThreadNumber Then
                        thdTasks(iCnt).Suspend()
                        If thdLiveTasks Is Nothing Then
                            ReDim thdLiveTasks(0)
                        ElseIf thdLiveTasks.Length = 1 Then
                            ReDim Preserve thdLiveTasks(1)
                        ElseIf thdLiveTasks.Length = 2 Then
                            ReDim Preserve thdLiveTasks(2)
                        Else
                            ReDim Preserve thdLiveTasks(thdLiveTasks.Length)
                        End If
                        If Not thdLiveTasks Is Nothing Then
                            thdLiveTasks(thdLiveTasks.Length - 1) = thdTasks(iCnt)
                            ' Here Resume is attempted only when the state is exactly Suspended; a
                            ' thread whose state carries other flags as well is left for the final
                            ' Resume pass below.
                            If thdLiveTasks(thdLiveTasks.Length - 1).ThreadState = Threading.ThreadState.Suspended Then
                                Try
                                    thdLiveTasks(thdLiveTasks.Length - 1).Resume()
                                Catch exp As Exception
                                    Debug.WriteLine("Error occurred in Thread ReArrange")
                                End Try
                            End If
                        End If

                    End If
                Next iCnt

                thdTasks = Nothing
                If Not thdLiveTasks Is Nothing Then
                    ReDim thdTasks(thdLiveTasks.Length - 1)
                    Array.Copy(thdLiveTasks, thdTasks, thdLiveTasks.Length)
                Else
                End If

                ' Every kept thread gets a Resume; one that is not suspended throws, which is
                ' caught and logged so the loop goes on.
                If Not thdTasks Is Nothing Then
                    For iCnt = LBound(thdTasks) To UBound(thdTasks)
                        Try
                            thdTasks(iCnt).Resume()
                        Catch exp As Exception
                            Debug.WriteLine("Error occurred in Thread ReArrange")
                        End Try
                    Next iCnt
                End If
            End If

        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "ReArrange"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Starts one job: grows thdTasks and oThreadInfos by one slot each, creates the worker through
    ''' cNewThread.CreateThread for the chosen operation, names it, fills the new record and only
    ''' then starts the thread, so the worker can already find its own record.
    ''' </summary>
    Public Sub ThreadAdd(ByVal iOperationType As Int16, ByVal sProfileName As String, ByVal iTaskNumber As Integer)
        Dim sBackupLabel As String
        Dim sTempName As String
        Try
            ' Same one-slot growth for both arrays; ReDim Preserve on Nothing yields a single
            ' slot.
            If Not thdTasks Is Nothing Then
                If thdTasks.Length = 1 Then
                    ReDim Preserve thdTasks(1)
                Else
                    ReDim Preserve thdTasks(thdTasks.Length)
                End If
            Else
                ReDim Preserve thdTasks(0)
            End If

            If Not oThreadInfos Is Nothing Then
                If oThreadInfos.Length = 1 Then
                    ReDim Preserve oThreadInfos(1)
                Else
                    ReDim Preserve oThreadInfos(oThreadInfos.Length)
                End If
            Else
                ReDim Preserve oThreadInfos(0)
            End If
            ' Synchronize and cleanup receive a profile name converted from the description the
            ' caller passed, and synchronize first adds its tab on the main form; backup receives
            ' the label returned by GetRealBackUpLabel.
            Select Case iOperationType
                Case Schedule_Operation.SYNCHRONIZEOPERATION
                    sProfileName = GetProfileNameForDesc(sProfileName)
                    gfrm_main.AddSynchTabBySched(GetProfileDescForName(sProfileName))
                    thdTasks(thdTasks.Length - 1) = _
                    cNewThread.CreateThread(AddressOf CallSynchronize, sProfileName)

                Case Schedule_Operation.BACKUPOPERATION
                    sBackupLabel = GetRealBackUpLabel(sProfileName)
                    thdTasks(thdTasks.Length - 1) = _
                    cNewThread.CreateThread(AddressOf CallBackup, sBackupLabel)
                Case Schedule_Operation.CLEANUPOPERATION
                    sProfileName = GetProfileNameForDesc(sProfileName)
                    thdTasks(thdTasks.Length - 1) = _
                    cNewThread.CreateThread(AddressOf CallCleanUP, sProfileName)
            End Select

            ' Names the thread "T" plus one more than the number in the previous last thread's
            ' name. Str puts a leading space before non-negative numbers, so the first thread is
            ' "T 0"; a previous name "T 4" gives Substring(1) " 4", Trim "4", Val 4 and the new
            ' name "T 5". Names are never renumbered when threads are removed, and a naming error
            ' is ignored.
            Try
                If Not thdTasks Is Nothing Then
                    If thdTasks.Length >= 2 Then
                        sTempName = thdTasks(thdTasks.Length - 2).Name
                        sTempName = sTempName.Substring(1)
                        sTempName = sTempName.Trim()
                        thdTasks(thdTasks.Length - 1).Name = "T" & Str(Val(sTempName) + 1)
                    Else
                        thdTasks(thdTasks.Length - 1).Name = "T" & Str(thdTasks.Length - 1)

                    End If
                End If

            Catch exp As Exception

            End Try

            ' Fills the new last record; CallSynchronize reads m_iTaskNumber from the last record,
            ' so this has to be complete before Start.
            oThreadInfos(oThreadInfos.Length - 1).m_iOperation = iOperationType
            ' For a backup the record holds the profile name stored in the backup file for that
            ' label, not the label itself, so StopThread and GetIndexOfProfile find backups by
            ' profile name.
            If iOperationType = Schedule_Operation.BACKUPOPERATION Then
                'Process for ad-hoc backup
                Dim objBackupFileHandling As New clsBackupFileHandling
                Dim sBckpProfileName As String = _
                                objBackupFileHandling.getProfileName(sBackupLabel)
                ' The backup file is closed as soon as the name has been read.
                objBackupFileHandling.closeBackupFile()
                oThreadInfos(oThreadInfos.Length - 1).m_sProfileName = sBckpProfileName
            Else
                oThreadInfos(oThreadInfos.Length - 1).m_sProfileName = sProfileName
            End If

            oThreadInfos(oThreadInfos.Length - 1).m_sThreadName = _
                        thdTasks(thdTasks.Length - 1).Name
            oThreadInfos(oThreadInfos.Length - 1).m_iTaskNumber = iTaskNumber
            oThreadInfos(oThreadInfos.Length - 1).m_lTotBytes = 0
            oThreadInfos(oThreadInfos.Length - 1).m_lTotDone = 0
            ' Start comes last, after both arrays and the record are complete.
            thdTasks(thdTasks.Length - 1).Start()
            RaiseEvent eTaskInvoked(sProfileName, iOperationType)

        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "ThreadAdd"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Removes the first job whose record has this profile name, under g_ThreadRearrangeMutex. It
    ''' closes the schedule task if the record still has one, drops the record, compacts thdTasks
    ''' without that thread and raises eUpdateMainForm; bIsFromMainThread chooses between aborting
    ''' another thread and waiting for it, or ending the current worker thread itself.
    ''' </summary>
    Public Sub StopThread(ByVal sProfileName As String, ByVal sStateString As String, _
                                ByVal bIsFromMainThread As Boolean)
        Dim iCnt As Integer
        Dim iTempCount As Integer
        Dim iNewIndex As Integer
        Dim sThreadName As String
        Dim udtThreadInfo() As udtThreadInfo = Nothing
        Try
            'Wait for the Thread Rearrange to complete
            Debug.WriteLine("WaitOne in " & Thread.CurrentThread.Name)
            ' A Mutex must be released on the thread that acquired it, which is why each exit path
            ' below releases it before returning or aborting.
            g_ThreadRearrangeMutex.WaitOne()

            iTempCount = -1

            If oThreadInfos Is Nothing Then
                Debug.WriteLine("oThreadInfos Is Nothing ReleaseMutex in " & _
                                                      Thread.CurrentThread.Name)
                g_ThreadRearrangeMutex.ReleaseMutex()
                Exit Sub
            End If


            ' Only the first record with this profile name is stopped; its thread name is kept to
            ' find the Thread after the record is gone.
            For iCnt = 0 To oThreadInfos.Length - 1
                If oThreadInfos(iCnt).m_sProfileName = sProfileName Then
                    sThreadName = oThreadInfos(iCnt).m_sThreadName
                    iTempCount = iCnt
                    Exit For
                End If
            Next iCnt

            If iTempCount = -1 Then
                g_ThreadRearrangeMutex.ReleaseMutex()
                Exit Sub
            End If

            ' Records detached to -1 by UpdateTaskNumbers have no task left to update.
            If Not oThreadInfos(iTempCount).m_iTaskNumber < 0 Then
                'TRY TO INVOKE THE NEXT TASK if certain time remaining
                m_itasknumberforbackup = iTempCount

                If bIsFromMainThread Then

                    ' From the main thread the task is always marked as aborted by the user; from
                    ' a worker the caller's state string is stored instead.
                    UpdateTaskAfterInvoke(False, oThreadInfos(iTempCount).m_iTaskNumber, Trim(Str(SchedulerStates.ABORTEDBYUSER)), True)
                    'Fill the Task Listview
                    frmScheduleManager.SharedFillTaskList()
                Else
                    UpdateTaskAfterInvoke(False, oThreadInfos(iTempCount).m_iTaskNumber, sStateString, True)
                    'Fill the Task Listview
                    frmScheduleManager.SharedFillTaskList()
                End If

            End If

            'Rearrange Thread 
            If Not oThreadInfos Is Nothing Then
                ' Builds a copy one shorter without the stopped record, or Nothing when it was the
                ' only one; records A, B, C stopping B leave A, C.
                If oThreadInfos.Length = 1 Then
                    udtThreadInfo = Nothing
                ElseIf oThreadInfos.Length = 2 Then
                    ReDim udtThreadInfo(0)
                Else
                    ReDim udtThreadInfo(oThreadInfos.Length - 2)
                End If
                If Not udtThreadInfo Is Nothing Then
                    iNewIndex = 0
                    For iCnt = 0 To oThreadInfos.Length - 1
                        If Not iCnt = iTempCount Then
                            udtThreadInfo(iNewIndex) = oThreadInfos(iCnt)
                            iNewIndex = iNewIndex + 1
                        End If
                    Next iCnt
                    'Delete the Thread Info array
                    iNewIndex = 0
                    ReDim oThreadInfos(udtThreadInfo.Length - 1)
                    Array.Copy(udtThreadInfo, oThreadInfos, udtThreadInfo.Length)
                Else
                    oThreadInfos = Nothing
                End If
            End If
            'Perform the dance of throwing the thread that has
            'Finished execution out of thdTasks Array and 
            'moving other threads up for execution
            For iCnt = 0 To thdTasks.Length - 1
                ' The Thread is found by the saved name, since positions in thdTasks differ from
                ' those in oThreadInfos.
                If thdTasks(iCnt).Name = sThreadName Then

                    ' A worker stopping itself cannot Join itself: it compacts the array, raises
                    ' the event, releases the mutex and then aborts the current thread, so nothing
                    ' after Abort runs. The resulting ThreadAbortException lands in the empty
                    ' handler below and the runtime raises it again at the end of that handler.
                    If Not bIsFromMainThread Then
                        System.Diagnostics.Debug.WriteLine("Current thread name : " & Thread.CurrentThread.Name & " bIsFromMainThread : " & _
                                        bIsFromMainThread)

                        ReArrange(iCnt)
                        RaiseEvent eUpdateMainForm(sProfileName, sStateString)

                        g_ThreadRearrangeMutex.ReleaseMutex()

                        Thread.CurrentThread.Abort()

                    Else
                        'If this thread trying to stop itself cant call ABORT or JOIN
                        'It will result in DEADLOCK
                        System.Diagnostics.Debug.WriteLine("Current thread name : " & Thread.CurrentThread.Name & " bIsFromMainThread : " & _
                                        bIsFromMainThread)
                        ' From the main thread the worker is aborted and Join waits until it has
                        ' ended before the array is compacted and the event raised.
                        thdTasks(iCnt).Abort()
                        thdTasks(iCnt).Join()
                        ReArrange(iCnt)
                        RaiseEvent eUpdateMainForm(sProfileName, sStateString)

                        g_ThreadRearrangeMutex.ReleaseMutex()
                    End If
                    Exit For
                End If
            Next iCnt

        Catch exp As ThreadAbortException

        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "stopThread"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
            'Release the Thread Rearrangement Mutex
            g_ThreadRearrangeMutex.ReleaseMutex()


        End Try
    End Sub

    ''' <summary>
    ''' Returns the profile name of the first record with this thread name, or an empty string when
    ''' nothing is running or no name matches.
    ''' </summary>
    Public Function GetProfileName(ByVal sThreadName As String) As String
        Dim iCnt As Integer
        Try
            If oThreadInfos Is Nothing Then
                Return ""
            End If

            For iCnt = 0 To UBound(oThreadInfos)
                If oThreadInfos(iCnt).m_sThreadName = sThreadName Then
                    Return oThreadInfos(iCnt).m_sProfileName
                End If
            Next iCnt
            Return ""


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "GetProfileName"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Keeps record task numbers aligned when schedule tasks are removed. -1 detaches every record;
    ''' any other value detaches the record with that number and shifts higher numbers down by one,
    ''' so records 2, 3 and 5 with 3 removed become 2, -1 and 4.
    ''' </summary>
    Public Function UpdateTaskNumbers(ByVal iTaskNumber As Integer)
        Dim iCnt As Integer
        Try
            'If there has been an increase in the task present, 
            'reset all the Task Numbers to -1
            If iTaskNumber = -1 Then
                If Not oThreadInfos Is Nothing Then
                    For iCnt = LBound(oThreadInfos) To UBound(oThreadInfos)
                        oThreadInfos(iCnt).m_iTaskNumber = -1
                    Next iCnt
                End If
            Else
                If Not oThreadInfos Is Nothing Then
                    For iCnt = LBound(oThreadInfos) To UBound(oThreadInfos)
                        ' The equality test runs first, so a record just set to -1 is not then
                        ' decremented.
                        If oThreadInfos(iCnt).m_iTaskNumber = iTaskNumber Then
                            oThreadInfos(iCnt).m_iTaskNumber = -1
                        End If
                        If oThreadInfos(iCnt).m_iTaskNumber > iTaskNumber Then
                            oThreadInfos(iCnt).m_iTaskNumber = _
                                    oThreadInfos(iCnt).m_iTaskNumber - 1
                        End If
                    Next iCnt
                End If
            End If


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "UpdateTaskNumbers"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Stores transfer totals on the first record with this profile name; does nothing when nothing
    ''' is running or no record matches.
    ''' </summary>
    Public Sub SetEstimDataTransf(ByVal sProfileName As String, _
                                        ByVal lTotBytes As Long, ByVal lTotDone As Long)
        Dim iIndex As Integer
        Dim iTempCount As Integer
        Try
            iTempCount = -1
            If oThreadInfos Is Nothing Then
                Exit Sub
            End If
            For iIndex = 0 To oThreadInfos.Length - 1
                If oThreadInfos(iIndex).m_sProfileName = sProfileName Then
                    iTempCount = iIndex
                    Exit For
                End If
            Next iIndex

            If iTempCount = -1 Then
                Exit Sub
            End If

            oThreadInfos(iTempCount).m_lTotBytes = lTotBytes
            oThreadInfos(iTempCount).m_lTotDone = lTotDone


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "SetEstimDataTransf"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the position in oThreadInfos of the first record with this profile name, or -1. The
    ''' read is guarded by g_GetIndexofProfileMutex, a different mutex from the one StopThread holds
    ''' while it rewrites the array.
    ''' </summary>
    Public Function GetIndexOfProfile(ByVal sProfileName As String) As Integer
        Dim iCnt As Integer
        Try
            'Wait for the Thread Rearrange to complete
            g_GetIndexofProfileMutex.WaitOne()
            If oThreadInfos Is Nothing Then
                g_GetIndexofProfileMutex.ReleaseMutex()
                Return -1
            End If

            For iCnt = 0 To oThreadInfos.Length - 1
                If oThreadInfos(iCnt).m_sProfileName Is Nothing Then
                    'IF we get entry like this,
                    'it means array element is just created and values are still being 
                    'populated in the array element
                End If
                If oThreadInfos(iCnt).m_sProfileName = sProfileName Then
                    g_GetIndexofProfileMutex.ReleaseMutex()
                    Return iCnt
                End If
            Next iCnt
            g_GetIndexofProfileMutex.ReleaseMutex()
            Return -1
        Catch exp As Threading.ThreadAbortException
            ' An abort during the lookup returns -1 without showing the error dialog.
            Return -1
        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "GetIndexOfProfile"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Aborts threads whose state is exactly Running and spins until each leaves that state, then
    ''' drops both arrays. Threads in any other state, such as sleeping or suspended, are not
    ''' aborted, and oThreadInfos is cleared only when thdTasks exists.
    ''' </summary>
    Public Sub Dispose()
        Dim iThd As Integer
        If Not thdTasks Is Nothing Then
            For iThd = LBound(thdTasks) To UBound(thdTasks)
                If thdTasks(iThd).ThreadState = Threading.ThreadState.Running Then
                    thdTasks(iThd).Abort()
                    ' Busy wait with no sleep; it ends once the aborted thread's state is no
                    ' longer exactly Running.
                    Do While thdTasks(iThd).ThreadState = Threading.ThreadState.Running
                    Loop
                End If
            Next iThd
            thdTasks = Nothing
            oThreadInfos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Worker body for a synchronize job. It selects the schedule node for this job and the
    ''' matching profile node in the main form's trees, then runs the synchronization with the main
    ''' thread object supplied by the main form.
    ''' </summary>
    Public Function CallSynchronize(ByVal sProfileName As String)
        Dim iCnt As Integer

        Try
            Dim objSynch As New clsSynchronize(sProfileName, True, False)

            ' Uses the last record, the one ThreadAdd filled just before Start; task numbers are
            ' 1-based here, so task 1 selects child 0 of the first schedules node.
            g_oFrmMain.trvSchedules.SelectedNode = _
                                    g_oFrmMain.trvSchedules.Nodes(0).Nodes(oThreadInfos(oThreadInfos.Length - 1).m_iTaskNumber - 1)

            ' Selects the profile node whose text equals the selected schedule node's text; if
            ' several match, the last one wins.
            For iCnt = 0 To g_oFrmMain.trvProfiles.Nodes(1).GetNodeCount(False) - 1
                If g_oFrmMain.trvProfiles.Nodes(1).Nodes(iCnt).Text = _
                                        g_oFrmMain.trvSchedules.SelectedNode.Text Then
                    g_oFrmMain.trvProfiles.SelectedNode = g_oFrmMain.trvProfiles.Nodes(1).Nodes(iCnt)
                End If
            Next iCnt
            objSynch.SynchronizationWrapper(gfrm_main.getSynchMainThreadObject)


        Catch exp As Exception
            ' An abort reports the user-abort state; any other exception reports OTHEREXCEPTION
            ' followed by "<" and the message. Trim drops the leading space Str puts before the
            ' number.
            If exp.GetType.Equals(GetType(Threading.ThreadAbortException)) Then
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                     Trim(Str(SchedulerStates.ABORTEDBYUSER)))
            Else
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                Trim(Str(SchedulerStates.OTHEREXCEPTION)) & "<" & exp.Message)
            End If
        End Try

        ' Runs after a normal finish and also after a non-abort exception, so in that case
        ' listeners receive both the error state and "2"; an abort does not get here because the
        ' runtime raises ThreadAbortException again at the end of the Catch.
        RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, "2")
        g_oFrmMain.ChangeStopEnablityForScheduledTransfer()
    End Function

    ''' <summary>
    ''' Worker body for a cleanup job. While it runs, the main form's stop control is enabled if
    ''' this profile is the one selected in the profiles tree, and disabled again on success or on a
    ''' non-abort error.
    ''' </summary>
    Public Function CallCleanUP(ByVal sProfileName As String)
        Dim sError As String
        Dim sTempProfile As String
        Try
            Dim objCleanUp As New cCleanUpCache(sProfileName)
            sTempProfile = GetProfileDescForName(sProfileName)
            If String.Compare(sTempProfile, g_oFrmMain.trvProfiles.SelectedNode.Text) = 0 Then
                'Disable Delete Cache button
                g_oFrmMain.EnableStop(True)
            End If

            ' A returned message is turned into an exception so it is reported through the same
            ' OTHEREXCEPTION path as any other failure.
            sError = objCleanUp.CleanUpForScheduler()
            If Not sError = Nothing Then
                Throw New Exception(sError)
            End If

            If String.Compare(sTempProfile, g_oFrmMain.trvProfiles.SelectedNode.Text) = 0 Then
                'Disable Delete Cache button
                g_oFrmMain.EnableStop(False)
            End If
            'To make sure Ok button is Enabled after the Reminder/Scheduled Transfer is over
            RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, "2")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(Threading.ThreadAbortException)) Then
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                     Trim(Str(SchedulerStates.ABORTEDBYUSER)))
            Else
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                Trim(Str(SchedulerStates.OTHEREXCEPTION)) & "<" & exp.Message)
                ' On an abort the stop control is left as it was; only other errors reset it here.
                If String.Compare(sTempProfile, g_oFrmMain.trvProfiles.SelectedNode.Text) = 0 Then
                    'Disable Delete Cache button
                    g_oFrmMain.EnableStop(False)
                End If
            End If
        End Try
    End Function


    ''' <summary>
    ''' Worker body for a backup job, driven by a backup label. It looks up the profile for the
    ''' label, runs the backup wizard's scheduler entry point, removes the label from the explicitly
    ''' activated list and reports "2"; the stop control follows the same pattern as cleanup,
    ''' compared by profile name rather than by description.
    ''' </summary>
    Public Function CallBackup(ByVal sBackUpLabel As String)
        Dim sProfileName As String
        Try

            Dim objBackUpWizard As New frmBackupWizard
            sProfileName = GetBackUpRecord(sBackUpLabel)
            If String.Compare(GetProfileNameForDesc _
                              (g_oFrmMain.trvProfiles.SelectedNode.Text), sProfileName) = 0 Then
                'Disable Stop Auto Transfer button
                g_oFrmMain.EnableStop(True)
            End If
            objBackUpWizard.invokeBackupFromScheduler(sBackUpLabel)
            objBackUpWizard.Dispose()

            'Remove the profile from teh list
            modThreading.RemoveFromExplicitActivatedProfiles(sBackUpLabel)
            If String.Compare(GetProfileNameForDesc _
                                                (g_oFrmMain.trvProfiles.SelectedNode.Text), sProfileName) = 0 Then
                'Disable Stop Auto Transfer button
                g_oFrmMain.EnableStop(False)
            End If

            RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, "2")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(Threading.ThreadAbortException)) Then
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                     Trim(Str(SchedulerStates.ABORTEDBYUSER)))
            Else
                RaiseEvent eThreadFinished(System.Threading.Thread.CurrentThread.Name, _
                Trim(Str(SchedulerStates.OTHEREXCEPTION)) & "<" & exp.Message)

            End If
            ' Unlike the other bodies, the stop control is reset after an abort as well.
            If String.Compare(GetProfileNameForDesc _
                                               (g_oFrmMain.trvProfiles.SelectedNode.Text), sProfileName) = 0 Then
                'Disable Stop Auto Transfer button
                g_oFrmMain.EnableStop(False)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Called with the name of a worker that has ended: marks its schedule task "Completed",
    ''' removes its record from oThreadInfos and compacts thdTasks with ReArrange. Returns True when
    ''' nothing is running or the removal completed, and False if an error was reported.
    ''' </summary>
    Public Function ThreadFinished(ByVal sThreadName As String) As Boolean
        Dim iCnt As Integer
        Dim iThreadThatFinishedNumber As Integer
        Dim udtThreadInfo() As udtThreadInfo
        Dim iRetVal As Integer
        Dim sTempThreadName As String

        Try
            ThreadFinished = False
            If oThreadInfos Is Nothing Then
                ThreadFinished = True
                Exit Function
            End If

            For iCnt = 0 To oThreadInfos.Length - 1
                If oThreadInfos(iCnt).m_sThreadName = sThreadName Then
                    sTempThreadName = oThreadInfos(iCnt).m_sThreadName
                    iThreadThatFinishedNumber = iCnt
                    Exit For
                End If
            Next iCnt

            Debug.Write("In ThreadFinished : Thread Name : " & sThreadName & "" _
                        & ". Number in array : " & CStr(iThreadThatFinishedNumber) & vbNewLine)

            ' The task is updated before the record is removed, because the task number is read
            ' from that record.
            UpdateTaskAfterInvoke(False, oThreadInfos(iThreadThatFinishedNumber).m_iTaskNumber, _
                                        "Completed", True)


            'First rearrange the  oThreadInfos and remove the completed thread ID
            ReDim udtThreadInfo(oThreadInfos.Length - 2)
            If udtThreadInfo Is Nothing Then
                ReDim udtThreadInfo(oThreadInfos.Length - 1)
            End If

            'Remove the Thread Info of the Thread that finished and block the Thread 
            'Rearrangement 

            iRetVal = 0
            ' Copies every other record in order; three records with the second finished leave the
            ' first and third.
            For iCnt = 0 To oThreadInfos.Length - 1
                If Not iCnt = iThreadThatFinishedNumber Then
                    udtThreadInfo(iRetVal) = oThreadInfos(iCnt)
                    iRetVal = iRetVal + 1
                End If
            Next iCnt
            iRetVal = 0

            'Now delete this record from the oThreadInfos array
            ReDim oThreadInfos(udtThreadInfo.Length - 1)
            Array.Copy(udtThreadInfo, oThreadInfos, udtThreadInfo.Length)

            Try
                ' Errors from the compaction are ignored so the function still returns True.
                ReArrange()
            Catch exp As Exception

            End Try
            ThreadFinished = True


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "ThreadFinished"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try


    End Function

    Private Function RearrangeThreadArray(ByVal iThreadThatFinishedNumber As Integer)
        Dim iCnt As Integer
        Dim thdLiveTasks As Threading.Thread()

        Try
            For iCnt = 0 To iThreadThatFinishedNumber - 1
                If thdTasks(iCnt).IsAlive Then
                    thdTasks(iCnt).Suspend()
                    If thdLiveTasks Is Nothing Then
                        ReDim thdLiveTasks(0)
                    Else
                        ReDim Preserve thdLiveTasks(thdLiveTasks.Length - 2)
                    End If
                    thdLiveTasks(thdLiveTasks.Length - 1) = thdTasks(iCnt)
                    If thdLiveTasks(thdLiveTasks.Length - 1).ThreadState = Threading.ThreadState.Suspended Then
                        Try
                            thdLiveTasks(thdLiveTasks.Length - 1).Resume()
                        Catch exp As Exception
                            Debug.WriteLine("Error occurred in Thread ReArrange")
                        End Try
                    End If
                End If
            Next iCnt

            For iCnt = iThreadThatFinishedNumber + 1 To thdTasks.Length - 1
                If thdTasks(iCnt).IsAlive Then
                    thdTasks(iCnt).Suspend()
                    If thdLiveTasks Is Nothing Then
                        ReDim thdLiveTasks(0)
                    Else
                        ReDim Preserve thdLiveTasks(thdLiveTasks.Length - 2)
                    End If
                    thdLiveTasks(thdLiveTasks.Length - 1) = thdTasks(iCnt)
                    If thdLiveTasks(thdLiveTasks.Length - 1).ThreadState = Threading.ThreadState.Suspended Then
                        Try
                            thdLiveTasks(thdLiveTasks.Length - 1).Resume()
                        Catch exp As Exception
                            Debug.WriteLine("Error occurred in Thread ReArrange")
                        End Try
                    End If
                End If
            Next iCnt

            Array.Clear(thdTasks, 0, thdTasks.Length)
            If Not thdLiveTasks Is Nothing Then
                ReDim thdTasks(thdLiveTasks.Length - 1)
                Array.Copy(thdLiveTasks, thdTasks, thdLiveTasks.Length)
            Else
                ReDim thdTasks(0)

            End If


        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "RearrangeThreadArray"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Resolves the host of each named profile once and caches the first returned address under the
    ''' profile name. Names that are empty, already cached, or whose lookup raises SocketException
    ''' are skipped; failed ones are tried again on the next call.
    ''' </summary>
    Private Sub GetIpAddresses(ByVal sProfileList() As String)
        If Not sProfileList Is Nothing Then
            For iCnt As Integer = LBound(sProfileList) To UBound(sProfileList)
                If Not sProfileList(iCnt) = Nothing Then
                    'Code to get the IPAddresses
                    Dim udtProfile As udtProfileRec = ProfileRead(sProfileList(iCnt))
                    Dim sHostName() As String = Split(udtProfile.m_sHostName, "(")
                    Dim oIPAddress As Net.IPAddress

                    ' A name listed twice is resolved only once, because the second pass finds it
                    ' in the hashtable.
                    If Not IPAddressHash.Contains(sProfileList(iCnt)) Then
                        Try
                            ' Only the text before the first "(" of the host is resolved, and only
                            ' the first address of the result is kept.
                            oIPAddress = Net.Dns.Resolve(sHostName(0)).AddressList(0)

                            If oIPAddressStruct Is Nothing Then
                                ReDim oIPAddressStruct(0)
                            ElseIf oIPAddressStruct.Length = 1 Then
                                ReDim Preserve oIPAddressStruct(1)
                            Else
                                ReDim Preserve oIPAddressStruct(oIPAddressStruct.Length)
                            End If
                            ' The hashtable entry added next holds a boxed copy of this structure,
                            ' not a reference to the array slot.
                            oIPAddressStruct(UBound(oIPAddressStruct)).m_oIPAddress = oIPAddress

                            'Add to Hashtable
                            IPAddressHash.Add(sProfileList(iCnt), oIPAddressStruct(UBound(oIPAddressStruct)))

                        Catch oSckExcp As Net.Sockets.SocketException
                            'DO NOTHING, BU BYPASS
                        End Try
                    End If
                End If
            Next iCnt
        End If
    End Sub
    Private Function AreALL_IPAddressesConflict() As Boolean
        If Not oIPAddressStruct Is Nothing Then
            For iCnt As Integer = oIPAddressStruct.GetLowerBound(0) To oIPAddressStruct.GetUpperBound(0)
                For iSubCnt As Integer = iCnt To oIPAddressStruct.GetUpperBound(0)
                    If oIPAddressStruct(iCnt).m_oIPAddress Is oIPAddressStruct(iSubCnt).m_oIPAddress Then
                        Return True
                    End If
                Next iSubCnt
            Next iCnt
        End If
        Return False
    End Function

    ''' <summary>
    ''' A profile with no cache entry yields the structure's default value, whose address is
    ''' Nothing, since converting Nothing to a structure gives its default.
    ''' </summary>
    Private Function GetIPAddrOfProfile(ByVal sProfileName As String) As udtIPAddrStruct
        'GET IP ADDRESS FROM HASHTABLE
        GetIPAddrOfProfile = CType(IPAddressHash(sProfileName), udtIPAddrStruct)

    End Function
    ''' <summary>
    ''' True only when both profiles have a cached address and their text forms are equal, so an
    ''' unresolved profile never matches. GetIpAddresses has to run for both names first.
    ''' </summary>
    Private Function AreIPAddressesSame(ByVal sProfileName1 As String, ByVal sProfileName2 As String) As Boolean

        Dim oIPAddrStructForProfile1 As udtIPAddrStruct
        Dim oIPAddrStructForProfile2 As udtIPAddrStruct

        oIPAddrStructForProfile1 = GetIPAddrOfProfile(sProfileName1)
        oIPAddrStructForProfile2 = GetIPAddrOfProfile(sProfileName2)


        If oIPAddrStructForProfile1.m_oIPAddress Is Nothing Or _
            oIPAddrStructForProfile2.m_oIPAddress Is Nothing Then
            Return False
        Else
            If oIPAddrStructForProfile1.m_oIPAddress.ToString() = _
                oIPAddrStructForProfile2.m_oIPAddress.ToString() Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Lets a worker ask whether it should stop. Returns True when no records exist, or when the
    ''' thread at the position given by the current thread's name has that same name and is in
    ''' AbortRequested.
    ''' </summary>
    Public Function IsSchedulerThreadAbortRequested(ByVal szCurrentThread As String) As Boolean
        Try
            g_GetIndexofProfileMutex.WaitOne()
            If oThreadInfos Is Nothing Then
                g_GetIndexofProfileMutex.ReleaseMutex()
                Return True
            End If
            ' Parses the number after the first "T" of the thread name; Convert.ToInt16 accepts
            ' the leading space Str put there, so "T 3" gives 3.
            Dim index As Integer = Convert.ToInt16(Thread.CurrentThread.Name.Substring(Thread.CurrentThread.Name.IndexOf("T") + 1))

            ' Reads thdTasks through the oThreading instance rather than through this object's own
            ' field.
            If Not oThreading.thdTasks Is Nothing Then
                If oThreading.thdTasks.Length > 0 Then
                    If oThreading.thdTasks.Length >= index + 1 Then
                        ' The name check guards against the index pointing at a different thread
                        ' after compaction, since names keep their numbers while positions shift;
                        ' the state must equal AbortRequested exactly.
                        If oThreading.thdTasks(index).Name = Thread.CurrentThread.Name And _
                                        oThreading.thdTasks(index).ThreadState = Threading.ThreadState.AbortRequested Then
                            g_GetIndexofProfileMutex.ReleaseMutex()
                            Return True
                        End If
                    End If
                End If
            End If
            g_GetIndexofProfileMutex.ReleaseMutex()
            Return False

        Catch exp As Exception
            Dim frmSendError As New frmSendError
            With frmSendError
                .FormNameForBug = "cThreading"
                .SubroutineNameForBug = "IsSchedulerThreadAbortRequested"
                .ErrDescriptionForBug = exp.Message
                .Errn = -1
                .ErrStacktrace = exp.StackTrace
                .Errp = exp.Source
            End With
            frmSendError.ShowDialog()
            Return False
        End Try
    End Function
End Class
End Namespace
