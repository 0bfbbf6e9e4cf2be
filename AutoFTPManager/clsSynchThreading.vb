' Starts, tracks and stops per-profile synchronization worker threads and relays their progress to
' the main window. Main builds a clsSynchronize for a profile and starts its scan or its transfer
' on a new thread, which it stores in the last slot of frmMain.arUdtSynch. It also adds a progress
' bar and a percentage label to that profile's row in frmMain.lstP. stopSynchronization either
' asks oThreading to stop a scheduled job, or aborts the manual thread, clears its controls and
' calls removeThread under frmMain.oSynchMutex to compact the shared array.
' checkConflictingProfile compares a profile with each running one by folder nesting, host,
' resolved IP and user, and reports True when they overlap. Worker threads call the relay methods,
' which raise the matching events on the main window's thread with BeginInvoke.
Imports System.Threading
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports System.Net

Namespace AutoFTPManager
Public Class clsSynchThreading

    ''' <summary>
    ''' Maps a profile name to the IPv4 address string its host resolved to, or to Nothing when the
    ''' lookup failed. Entries are only ever added, so the first result for a profile stays for the
    ''' life of this instance. A conflict by IP is found only against profiles already cached here.
    ''' </summary>
    Private m_hashIPs As New Hashtable

    ''' <summary>
    ''' Main reads this when it builds the clsSynchronize and when it sets the slot's iSynchType (1
    ''' for preview, 0 for synchronization), so it must be set before Main is called.
    ''' stopSynchronization later picks its question from that iSynchType.
    ''' </summary>
    Public m_bIsPreview As Boolean = False

    '##############################################################################################
    Public Event eFinishedSynchronization(ByVal szProfileName As String, ByVal bFromScheduler As Boolean)

    ''' <summary>
    ''' Raised directly on the thread that calls stopSynchronization, not through BeginInvoke like
    ''' the relayed events below; the second argument is True for a scheduled job and False for a
    ''' manual thread.
    ''' </summary>
    Public Event eStoppedSynchronization(ByVal szProfileName As String, ByVal bfromScheduler As Boolean)

    Public Event eDataTransferComplete(ByVal szProfile As String, ByVal bFromScheduler As Boolean)

    Public Event eScanningDirectory(ByVal szProfile As String, ByVal szRemoteDir As String, ByVal bFromScheduler As Boolean, ByVal iPercentage As Integer)

    Public Event eDataTransferError(ByVal szProfile As String, ByVal bFromScheduler As Boolean, ByVal szError As String)

    Public Event eFileUploaded(ByVal szProfile As String, ByVal szFileName As String)

    Public Event eFileDownloaded(ByVal szProfile As String, ByVal szFileName As String)

    Public Event eErrorInFileUpload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

    Public Event eErrorInFileDownload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

    Public Event eScanningCompleted(ByVal szprofile As String, ByVal m_hsDownloadFile As Hashtable, ByVal iTDownload As Long, ByVal iTUpload As Long, ByVal arLstReplaceUpload As ArrayList, ByVal arLstReplaceDownload As ArrayList, ByVal m_arrDeleteLocal As ArrayList, ByVal m_arrDeleteRemote As ArrayList)

    Public Event eDeletedRemoteFile(ByVal szProfile As String, ByVal szFileName As String)

    Public Event eDeletedRemoteFolder(ByVal szProfile As String, ByVal szFolderName As String)

    Public Event eSubFolderCreated(ByVal szProfile As String, ByVal szSubFolderName As String)

    Public Event eAddItemsToQueue(ByVal szProfile As String, ByVal arLst As ArrayList, ByVal szComment As String, ByVal iOperType As Integer)

    Public Event eDeletedLocalFile(ByVal szProfile As String, ByVal szFileName As String)

    Public Event eDeletedLocalFolder(ByVal szProfile As String, ByVal szFolderName As String)

    Public Event eErrorInLocalDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

    Public Event eErrorInRemoteDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)
    '#############################################################################################


    Public Sub Main(ByVal szProfileName As String, Optional ByVal iSynchState As Integer = -1)

        ' The optional second constructor argument is left at its default; after this method
        ' returns, the object is reachable only through the delegate handed to the new thread.
        Dim oSynchRoutine As New clsSynchronize(szProfileName, , m_bIsPreview)

        ' -1, the default, starts with the scan pass; any other value starts the transfer
        ' directly.
        If (iSynchState = -1) Then

            ' The slot used is UBound of arUdtSynch, so the caller must already have appended this
            ' profile's slot, and the array must not be Nothing.
            frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).threadSynch = SimpleThread.CreateThread(AddressOf oSynchRoutine.ScanForSynchronization, Me)

        Else

            frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).threadSynch = SimpleThread.CreateThread(AddressOf oSynchRoutine.StartActualSynchronization, Me)

        End If

        ' The progress bar is a blue PictureBox placed inside a bordered Label; its width starts
        ' at 0 below.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress = New PictureBox
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress.BackColor = Color.Blue
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress.SizeMode = PictureBoxSizeMode.StretchImage
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress = New System.Windows.Forms.Label
        ' cProgressLabel lets worker threads set the percentage text without touching the control
        ' from the wrong thread.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress = New cProgressLabel
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.AutoSize = True
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.BorderStyle = BorderStyle.FixedSingle
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Visible = False
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Visible = False
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.TextAlign = ContentAlignment.MiddleRight
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Controls.Add(frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress)
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.BorderStyle = BorderStyle.None
        frmMain.lstP.Controls.Add(frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress)
        frmMain.lstP.Controls.Add(frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress)
        ' Layout is in lstP's client coordinates: the text label takes the first 32 pixels of
        ' column 1 and the bar takes the rest. With column 0 at 150 and column 1 at 200 pixels,
        ' the text label spans x 150 to 182, and the bar starts at 182 with a width of 168.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Left = frmMain.lstP.Columns(0).Width + 32
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Left = frmMain.lstP.Columns(0).Width
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Width = 32
        ' Items(0) is used only for the row height, so lstP must hold at least one item.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Height = frmMain.lstP.Items(0).Bounds.Height
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Width = frmMain.lstP.Columns(1).Width - 32
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Height = 13
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress.Height = 13
        ' The controls are aligned to the profile's own row, so NewgetIndexOfProfileFromList must
        ' find szProfileName in lstP.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Top = frmMain.lstP.Items(frmMain.NewgetIndexOfProfileFromList(szProfileName)).Bounds.Top
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Top = frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Top
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).threadSynch.Name = szProfileName
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lTotalDone = 0
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).picProgress.Width = 0
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblProgress.Visible = True
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Visible = True
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).lblTextProgress.Text = "0%"

        If m_bIsPreview Then
            frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).iSynchType = 1
        Else
            frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).iSynchType = 0
        End If

        ' Pending window messages, such as painting the new controls, are processed before the
        ' thread starts.
        Application.DoEvents()

        ' Start comes last so the slot's controls, name, counters and type are all set before the
        ' worker runs.
        frmMain.arUdtSynch(UBound(frmMain.arUdtSynch)).threadSynch.Start()
        Debug.WriteLine("Thread " & szProfileName & " Started")


    End Sub

    'stop is called here
    'KILLTHREAD
    Public Sub stopSynchronization(ByVal szProfile As String, Optional ByVal bFromScheduler As Boolean = False)

        ' There are two paths. A profile that oThreading reports as a scheduled job is stopped
        ' through oThreading, after a confirmation that depends on its operation. Otherwise the
        ' profile's manual thread in arUdtSynch is found, confirmed with the user, aborted and
        ' removed. bFromScheduler is overwritten on both paths, so the caller's value does not
        ' reach the event.
        Dim i As Integer
        Dim szTempProfile As String
        Dim iScheduleIndex As Integer
        Dim szTProfileName As String
        ' Scheduled jobs are tested first, so a profile that is both scheduled and in arUdtSynch
        ' is handled as scheduled.
        If oThreading.IsConflicting(szProfile) Then

            bFromScheduler = True
            ' When GetIndexOfProfile gives -1, no question is asked and the stop below still runs.
            iScheduleIndex = oThreading.GetIndexOfProfile(szProfile)
            If (iScheduleIndex <> -1) Then
                If oThreading.oThreadInfos(iScheduleIndex).m_iOperation = Schedule_Operation.SYNCHRONIZEOPERATION Then

                    ' The message box is owned by the main window, and only a Yes answer lets this
                    ' branch continue.
                    Dim eAnswer As MsgBoxResult = ShowMsgBox(AFM_Message.AFM_Messages.ask_To_Cancel_Synchronization, ModuleMain.gfrm_main)
                    If eAnswer = MsgBoxResult.Yes Then
                        If Not IsNothing(oThreading) Then
                            If Not IsNothing(oThreading.oThreadInfos) Then
                                iScheduleIndex = oThreading.GetIndexOfProfile(szProfile)
                                If iScheduleIndex <> -1 Then
                                    ' The index is read again after the answer; if the profile no
                                    ' longer has a slot, the method leaves without stopping
                                    ' anything.
                                    oThreading.oThreadInfos(iScheduleIndex).m_lTotBytes = -1
                                Else
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If
                        End If
                    Else
                        Exit Sub
                    End If

                ElseIf oThreading.oThreadInfos(iScheduleIndex).m_iOperation = Schedule_Operation.DOWNLOADINSTALL Then
                    Dim eAnswer As MsgBoxResult = ShowMsgBox(AFM_Message.AFM_Messages.ask_To_Stop_Scheduled_Download_and_Install, ModuleMain.gfrm_main)

                    If eAnswer = MsgBoxResult.Yes Then
                        If Not IsNothing(oThreading) Then
                            If Not IsNothing(oThreading.oThreadInfos) Then
                                iScheduleIndex = oThreading.GetIndexOfProfile(szProfile)
                                If iScheduleIndex <> -1 Then
                                    oThreading.oThreadInfos(iScheduleIndex).m_lTotBytes = -1
                                    ' The two download operations also disable the Stop command
                                    ' here; the synchronization case does not.
                                    g_oFrmMain.EnableStop(False)
                                Else
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                ElseIf oThreading.oThreadInfos(iScheduleIndex).m_iOperation = Schedule_Operation.DOWNLOAD_ONLY Then
                    Dim eAnswer As MsgBoxResult = ShowMsgBox(AFM_Message.AFM_Messages.ask_To_Stop_Scheduled_Download_Only, ModuleMain.gfrm_main)
                    If eAnswer = MsgBoxResult.Yes Then
                        oThreading.oThreadInfos(iScheduleIndex).m_lTotBytes = -1
                        g_oFrmMain.EnableStop(False)
                    Else
                        Exit Sub
                    End If
                End If
            End If

            Debug.WriteLine(Thread.CurrentThread.Name)
            oThreading.StopThread(szProfile, "Aborted", True)

            RaiseEvent eStoppedSynchronization(szProfile, True)

            ' The icon is looked up by profile description, so the name is first mapped with
            ' GetProfileDescForName.
            ModuleMain.gfrm_main.setInActiveProfileIcon(AFMProfileFunctions.modProfile.GetProfileDescForName(szProfile))

            ModuleMain.gfrm_main.ChangeStopEnablityForScheduledTransfer()

        Else

            bFromScheduler = False

            Dim iSynchIndex As Integer = -1
            ' The mutex is held only for the search and is released before the message box, so
            ' other threads can take it while the user answers.
            frmMain.oSynchMutex.WaitOne()

            If frmMain.arUdtSynch Is Nothing Then

                frmMain.oSynchMutex.ReleaseMutex()
                Exit Sub

            End If

            ' The first slot with exactly this profile name wins; iSynchIndex stays -1 when none
            ' matches, and then the method does nothing.
            For i = 0 To UBound(frmMain.arUdtSynch)

                szTProfileName = frmMain.arUdtSynch(i).szSynchProfile

                If StrComp(szTProfileName, szProfile) = 0 Then

                    iSynchIndex = i
                    Exit For

                End If

            Next

            frmMain.oSynchMutex.ReleaseMutex()

            If Not iSynchIndex = -1 Then

                'iSynchIndex will be always valid??????
                If frmMain.arUdtSynch(iSynchIndex).threadSynch Is Nothing Then

                    'Go ahead ... come out of stop
                    Exit Sub

                End If

                ' A thread that has finished but whose slot is still listed goes to the Else
                ' branch below.
                If frmMain.arUdtSynch(iSynchIndex).threadSynch.IsAlive Then

                    'Save the current profile name.
                    szTempProfile = frmMain.arUdtSynch(iSynchIndex).szSynchProfile

                    ' Cancel is only a starting value, since one of the two questions below always
                    ' replaces it.
                    Dim eAnswer As MsgBoxResult = MsgBoxResult.Cancel

                    If frmMain.arUdtSynch(iSynchIndex).iSynchType = 0 Then
                        eAnswer = ShowMsgBox(AFM_Message.AFM_Messages.ask_To_Cancel_Synchronization, ModuleMain.gfrm_main)
                    Else
                        eAnswer = ShowMsgBox(AFM_Message.AFM_Messages.ask_To_stop_preview, ModuleMain.gfrm_main)
                    End If


                    If eAnswer = MsgBoxResult.Yes Then

                        ' While the box was open, removeThread may have compacted the array. Index
                        ' iSynchIndex can then point at another profile or be out of range, and the Catch
                        ' handles the second case by leaving without stopping anything.
                        Try

                            'compare the current profile name with the profile name obtained from 
                            'the array before. If this is not the case, then it is highly possible that the user
                            'has stopped the thread while he was at the message box and another thread has come
                            'in the place of the current thread stopped. In this case, we should not stop this thread
                            If Not szTempProfile = frmMain.arUdtSynch(iSynchIndex).szSynchProfile Then

                                ShowMsgBox(AFM_Message.AFM_Messages.Addl_Message__Synchronization_has_Stopped, ModuleMain.gfrm_main)
                                Exit Sub

                            End If

                        Catch ex As Exception

                            Exit Sub

                        End Try

                        ' The mutex is taken once the thread has ended, and held across
                        ' removeThread, which takes no lock of its own, so callers must hold it
                        ' while the array is rebuilt. (The thread may be waiting for it: Mono does
                        ' not abort a thread out of a mutex wait, so the abort may come once it
                        ' holds the mutex.)
                        frmMain.arUdtSynch(iSynchIndex).lTotalLength = -1

                        ' The controls are hidden and taken off lstP before the abort, so the row
                        ' shows no progress while Join waits.
                        frmMain.arUdtSynch(iSynchIndex).lblProgress.Visible = False
                        frmMain.arUdtSynch(iSynchIndex).lblTextProgress.Visible = False
                        frmMain.arUdtSynch(iSynchIndex).picProgress.Visible = False
                        frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(iSynchIndex).lblProgress)
                        frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(iSynchIndex).lblTextProgress)
                        frmMain.arUdtSynch(iSynchIndex).lblProgress = Nothing
                        frmMain.arUdtSynch(iSynchIndex).lblTextProgress = Nothing
                        ' Abort raises ThreadAbortException in the worker, and Join blocks this
                        ' thread until the worker has ended.
                        frmMain.arUdtSynch(iSynchIndex).threadSynch.Abort()
                        frmMain.arUdtSynch(iSynchIndex).threadSynch.Join()
                        Try
                            frmMain.oSynchMutex.WaitOne()
                        Catch ex As AbandonedMutexException
                            ' The stopped thread ended inside the lock; it is this thread's now.
                        End Try
                        ' removeThread drops each slot named szProfile and resumes the other
                        ' threads while this thread still holds the mutex.
                        removeThread(szProfile, False)

                        'After the profile is stopped by the user, the stop menu button is to be disabled for all scheduled works of the corresponding profile
                        g_oFrmMain.ChangeStopEnablityForTransfer()


                        frmMain.oSynchMutex.ReleaseMutex()
                        Debug.WriteLine("after remove thread")

                        ' bFromScheduler is False on this path.
                        RaiseEvent eStoppedSynchronization(szProfile, bFromScheduler)


                    End If
                Else
                    ' The thread has already ended, so only the progress controls are cleared. The
                    ' slot stays in arUdtSynch because removeThread is not called here, so a second
                    ' stop finds its labels already cleared.
                    ShowMsgBox(AFM_Message.AFM_Messages.Addl_Message__Synchronization_is_already_stopped, ModuleMain.gfrm_main)
                    frmMain.oSynchMutex.WaitOne()
                    frmMain.arUdtSynch(iSynchIndex).lTotalLength = -1
                    If Not frmMain.arUdtSynch(iSynchIndex).lblProgress Is Nothing Then
                        frmMain.arUdtSynch(iSynchIndex).lblProgress.Visible = False
                        frmMain.arUdtSynch(iSynchIndex).lblTextProgress.Visible = False
                        frmMain.arUdtSynch(iSynchIndex).picProgress.Visible = False
                        frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(iSynchIndex).lblProgress)
                        frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(iSynchIndex).lblTextProgress)
                        frmMain.arUdtSynch(iSynchIndex).lblProgress = Nothing
                        frmMain.arUdtSynch(iSynchIndex).lblTextProgress = Nothing
                    End If
                    frmMain.oSynchMutex.ReleaseMutex()
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True when bAll is set and any slot exists; otherwise it returns True only if a slot
    ''' has exactly this profile name. With slots A and B, ("C", True) gives True and ("C", False)
    ''' gives False. The Nothing test runs before the mutex is taken, and the return inside the loop
    ''' releases the mutex first.
    ''' </summary>
    Public Function isConflicting(ByVal szProfile As String, ByVal bAll As Boolean) As Boolean

        Dim i As Integer

        If frmMain.arUdtSynch Is Nothing Then

            Return False

        End If

        If bAll Then

            If Not frmMain.arUdtSynch Is Nothing Then

                Return True

            End If

        End If

        frmMain.oSynchMutex.WaitOne()

        For i = 0 To UBound(frmMain.arUdtSynch)

            If StrComp(frmMain.arUdtSynch(i).szSynchProfile, szProfile) = 0 Then

                frmMain.oSynchMutex.ReleaseMutex()

                Return True

            End If

        Next


        frmMain.oSynchMutex.ReleaseMutex()
        Return False

    End Function

    ''' <summary>
    ''' Caches the host's address for a profile only the first time; a repeat call does nothing,
    ''' even if the host name differs or the first lookup cached Nothing. The function has no return
    ''' type, so it returns Object, and both paths give Nothing.
    ''' </summary>
    Public Function addIPAddressToHash(ByVal szProfileName As String, ByVal szHostName As String)

        Dim oMetaProfileRec As udtProfileRec

        If m_hashIPs.Contains(szProfileName) Then
            Return Nothing
        Else

            Dim szIPAddress As String = getIPAddress(szHostName)

            m_hashIPs.Add(szProfileName, szIPAddress)

        End If

    End Function


    ''' <summary>
    ''' Resolves the name with Dns.GetHostByName and keeps only the first address in the list.
    ''' IPAddress.Address is valid only for IPv4, so an IPv6 first address ends in the Catch, just
    ''' like a failed lookup, and yields Nothing.
    ''' </summary>
    Private Function getIPAddress(ByVal szName As String) As String

        Try

            Dim oHostEntry As System.Net.IPHostEntry = Dns.GetHostByName(szName)
            ' The address is rebuilt from its Long value, and ToString then gives its dotted form.
            Dim oIPAddress As New System.Net.IPAddress(oHostEntry.AddressList(0).Address)

            getIPAddress = oIPAddress.ToString

        Catch

            Return Nothing

        End Try


    End Function
    ''' <summary>
    ''' Tells whether another cached profile resolved to the same address as szHostName. The
    ''' profile's own address is resolved and cached on first use; DoEvents processes pending window
    ''' messages before the lookup blocks. Then every entry is scanned.
    ''' </summary>
    Private Function checkForConflictingIPs(ByVal szProfileName As String, ByVal szHostName As String) As Boolean

        Dim oHashEntry As System.Collections.DictionaryEntry
        Dim szIPAddress As String

        If Not m_hashIPs.Contains(szProfileName) Then

            System.Windows.Forms.Application.DoEvents()

            szIPAddress = getIPAddress(szHostName)

            m_hashIPs.Add(szProfileName, szIPAddress)

        Else

            ' A cached value, possibly Nothing from a failed lookup, is reused without resolving
            ' again.
            szIPAddress = CType(m_hashIPs.Item(szProfileName), String)

        End If

        Dim oHashEnumerator As System.Collections.IDictionaryEnumerator = m_hashIPs.GetEnumerator

        While (oHashEnumerator.MoveNext)

            oHashEntry = oHashEnumerator.Current

            System.Diagnostics.Debug.WriteLine(oHashEntry.Key)
            System.Diagnostics.Debug.WriteLine(oHashEntry.Value)

            ' These comparisons are late bound on Object values. A match where either address is
            ' Nothing returns False rather than True, and a match of two real addresses returns
            ' True.
            If oHashEntry.Key <> szProfileName And oHashEntry.Value = szIPAddress Then

                If oHashEntry.Value = Nothing Or szIPAddress = Nothing Then

                    Return False

                Else

                    Return True

                End If

            End If

        End While

        Return False

    End Function


    Public Function checkConflictingProfile(ByVal szProfileName As String) As Boolean

        'Cannot allow multiple related profiles to synchronize at the same time...Hence
        'this function tells whether the profile at hand conflicts with others
        Dim i As Integer
        Dim oMetaProfileRec As udtProfileRec
        Dim oTMetaProfileRec As udtProfileRec

        ' Order of tests: first a scheduled job for the profile, then, for each running slot, the
        ' same name, missing folders, local nesting on any host, and finally equal or nested
        ' folders, which count only when the host (by name or resolved IP) and the user name both
        ' match. The first deciding test returns; a slot that passes all of them moves the loop to
        ' the next slot.
        System.Windows.Forms.Application.DoEvents()

        If oThreading.IsConflicting(szProfileName) Then
            Return True
        End If

        If frmMain.arUdtSynch Is Nothing Then

            Return False

        End If

        ' ProfileRead is called once for the profile being checked, and once per running slot
        ' inside the loop.
        oMetaProfileRec = ProfileRead(szProfileName)

        For i = 0 To UBound(frmMain.arUdtSynch)

            If StrComp(frmMain.arUdtSynch(i).szSynchProfile, szProfileName) = 0 Then

                Return True

            End If

            oTMetaProfileRec = ProfileRead(frmMain.arUdtSynch(i).szSynchProfile)

            ' Missing folders on the checked profile return False for the whole check, so later
            ' slots are not compared.
            If oMetaProfileRec.m_sLocalFolder Is Nothing Or oMetaProfileRec.m_sRemoteFolder Is Nothing Then
                Debug.WriteLine("Nothing0")
                Return False
            End If

            ' A running slot whose profile has no folders has its progress labels hidden and
            ' removed from lstP. The check then returns False without looking at later slots, and
            ' the slot itself stays in arUdtSynch.
            If oTMetaProfileRec.m_sLocalFolder Is Nothing Or oTMetaProfileRec.m_sRemoteFolder Is Nothing Then

                Debug.WriteLine("Nothing1")
                frmMain.arUdtSynch(i).lblTextProgress.Visible = False
                frmMain.arUdtSynch(i).lblProgress.Visible = False
                frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(i).lblTextProgress)
                frmMain.lstP.Controls.Remove(frmMain.arUdtSynch(i).lblProgress)
                Return False

            End If

            ' Local nesting is a conflict whatever the host. Appending a backslash stops sibling
            ' prefixes from matching, and Replace folds the doubled backslash when the folder
            ' already ends in one. With C:\Data the prefix is C:\Data\, so C:\Data\Sub matches but
            ' C:\Database does not. Two identical folders with no trailing backslash match neither
            ' test and are caught only below.
            If oMetaProfileRec.m_sLocalFolder.StartsWith((oTMetaProfileRec.m_sLocalFolder & "\").Replace("\\", "\")) Then
                Return True
            End If


            If oTMetaProfileRec.m_sLocalFolder.StartsWith((oMetaProfileRec.m_sLocalFolder & "\").Replace("\\", "\")) Then
                Return True
            End If


            ' VB's Or evaluates both sides, so checkForConflictingIPs runs, and caches this
            ' profile's address, even when the host names already match.
            If oMetaProfileRec.m_sHostName = oTMetaProfileRec.m_sHostName Or checkForConflictingIPs(szProfileName, oMetaProfileRec.m_sHostName) Then

                If oMetaProfileRec.m_sUserName = oTMetaProfileRec.m_sUserName Then

                    ' When the host and the user are the same, an equal local root or an equal
                    ' remote root is a conflict.
                    If oMetaProfileRec.m_sLocalFolder = oTMetaProfileRec.m_sLocalFolder Or _
                        oMetaProfileRec.m_sRemoteFolder = oTMetaProfileRec.m_sRemoteFolder Then

                        Return True

                    Else
                        If oMetaProfileRec.m_sLocalFolder.StartsWith((oTMetaProfileRec.m_sLocalFolder & "\").Replace("\\", "\")) Then
                            Return True
                        End If
                        If oTMetaProfileRec.m_sLocalFolder.StartsWith((oMetaProfileRec.m_sLocalFolder & "\").Replace("\\", "\")) Then
                            Return True
                        End If
                        'checking parent child relationship in the remote root folders
                        ' A folder that only begins like the other one's is no conflict; later
                        ' running profiles are still checked.
                        If oMetaProfileRec.m_sRemoteFolder.StartsWith(oTMetaProfileRec.m_sRemoteFolder) Then

                            ' The longer folder goes first in each call; in this branch the
                            ' checked profile's remote folder begins with the running one's.
                            If IsRemoteFoldersConflicting(oMetaProfileRec.m_sRemoteFolder, oTMetaProfileRec.m_sRemoteFolder) Then Return True

                        ElseIf oTMetaProfileRec.m_sRemoteFolder.StartsWith(oMetaProfileRec.m_sRemoteFolder) Then

                            If (IsRemoteFoldersConflicting(oTMetaProfileRec.m_sRemoteFolder, oMetaProfileRec.m_sRemoteFolder)) Then

                                Return True

                            End If

                        End If

                    End If

                End If

            End If

        Next

        Return False

    End Function
    ''' <summary>
    ''' Runs the same exact-name search as isConflicting without bAll, but reads the array without
    ''' taking oSynchMutex.
    ''' </summary>
    Public Function isProfileOpearting(ByVal szProfileName As String) As Boolean

        Dim i As Integer

        If frmMain.arUdtSynch Is Nothing Then

            Return False

        End If

        For i = 0 To UBound(frmMain.arUdtSynch)

            If StrComp(frmMain.arUdtSynch(i).szSynchProfile, szProfileName) = 0 Then

                Return True

            End If

        Next

        Return False

    End Function

    Public Sub removeThread(ByVal szProfile As String, ByVal bFromSubThread As Boolean)
        'called when thread exits

        Dim i As Integer

        ' Rebuilds frmMain.arUdtSynch without the slots named szProfile. Live threads of other
        ' profiles are suspended while the array is copied. Afterwards every kept thread is
        ' resumed or interrupted.
        Dim arTemp() As udtSynch
        Dim iKeptCount As Integer = 0
        Dim iRemovedIndex As Integer = -1

        'GIVE CHANCE TO OTHER THREADS ... THIS IS UNSAFE
        If frmMain.arUdtSynch Is Nothing Then

        Else

            ' arTemp has the old length; the copy stops at the first slot that has no thread, so
            ' any later entries of arTemp keep their default value.
            ReDim arTemp(UBound(frmMain.arUdtSynch))

            For i = 0 To UBound(frmMain.arUdtSynch)

                If frmMain.arUdtSynch(i).threadSynch Is Nothing Then

                    Exit For

                End If

                ' A live thread of another profile is suspended before its slot is copied; threads
                ' of szProfile are left running.
                If frmMain.arUdtSynch(i).threadSynch.IsAlive = True And Not (StrComp(frmMain.arUdtSynch(i).szSynchProfile, szProfile) = 0) Then

                    frmMain.arUdtSynch(i).threadSynch.Suspend() 'RESUME FROM GUI

                ElseIf Not frmMain.arUdtSynch(i).threadSynch.ThreadState = System.Threading.ThreadState.Running And Not (StrComp(frmMain.arUdtSynch(i).szSynchProfile, szProfile) = 0) Then

                End If

                arTemp(i) = frmMain.arUdtSynch(i)

            Next

            ' The array is set to Nothing and then grown with ReDim Preserve, one slot per kept
            ' entry, so it stays Nothing when every slot is removed; the Nothing checks elsewhere
            ' read that as no running profile. For example, slots A, B and C with B removed become
            ' A at 0 and C at 1, so indices held before the call can point at another profile.
            frmMain.arUdtSynch = Nothing

            For i = 0 To UBound(arTemp)

                If Not StrComp(arTemp(i).szSynchProfile, szProfile) = 0 Then

                    ReDim Preserve frmMain.arUdtSynch(iKeptCount)

                    frmMain.arUdtSynch(iKeptCount) = arTemp(i)

                    iKeptCount = iKeptCount + 1

                Else

                    iRemovedIndex = i

                End If

            Next

            If Not frmMain.arUdtSynch Is Nothing Then

                For i = 0 To UBound(frmMain.arUdtSynch)

                    'be sure to resume self
                    Try

                        ' Resume throws ThreadStateException for a thread that is not suspended.
                        ' The empty Catch absorbs that and any other error, so one slot cannot
                        ' stop the loop.
                        If Not frmMain.arUdtSynch(i).threadSynch.ThreadState = (System.Threading.ThreadState.Suspended Or System.Threading.ThreadState.WaitSleepJoin) Or Not frmMain.arUdtSynch(i).threadSynch.ThreadState = System.Threading.ThreadState.WaitSleepJoin Then

                            frmMain.arUdtSynch(i).threadSynch.Resume() 'Resumes from remove thread...

                        Else

                            frmMain.arUdtSynch(i).threadSynch.Interrupt()

                        End If

                    Catch e As Exception
                    End Try

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' The transfer threads call these methods, and the events are raised on the main window's
    ''' thread, in the order called, for the handlers there fill controls (Mono's controls are
    ''' safe only on the thread that made them); the threads do not wait for the handlers.
    ''' </summary>
    Public Sub threadExit(ByVal szProfile As String, Optional ByVal bFromScheduler As Boolean = False)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eFinishedSynchronization(szProfile, bFromScheduler)))

    End Sub

    Public Sub DataTransferComplete(ByVal szProfile As String, Optional ByVal bFromScheduler As Boolean = False)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDataTransferComplete(szProfile, bFromScheduler)))

    End Sub

    Public Sub DataTransferError(ByVal szProfile As String, Optional ByVal bFromScheduler As Boolean = False, Optional ByVal szError As String = "")

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDataTransferError(szProfile, bFromScheduler, szError)))

    End Sub

    Public Sub fileUploaded(ByVal szProfile As String, ByVal szFileName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eFileUploaded(szProfile, szFileName)))

    End Sub

    Public Sub fileDownloaded(ByVal szProfile As String, ByVal szFileName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eFileDownloaded(szProfile, szFileName)))

    End Sub

    Public Sub errorInFileUpload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eErrorInFileUpload(szProfile, szFileName, szErrMsg)))

    End Sub

    Public Sub errorInFileDownload(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eErrorInFileDownload(szProfile, szFileName, szErrMsg)))

    End Sub

    Public Sub deletedRemoteFile(ByVal szProfile As String, ByVal szFileName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDeletedRemoteFile(szProfile, szFileName)))

    End Sub

    Public Sub deletedRemoteFolder(ByVal szProfile As String, ByVal szFolderName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDeletedRemoteFolder(szProfile, szFolderName)))

    End Sub

    Public Sub deletedLocalFile(ByVal szProfile As String, ByVal szFileName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDeletedLocalFile(szProfile, szFileName)))

    End Sub

    Public Sub deletedLocalFolder(ByVal szProfile As String, ByVal szFolderName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eDeletedLocalFolder(szProfile, szFolderName)))

    End Sub

    Public Sub errorInRemoteDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eErrorInRemoteDeletion(szProfile, szFileName, szErrMsg)))

    End Sub

    Public Sub errorInLocalDeletion(ByVal szProfile As String, ByVal szFileName As String, ByVal szErrMsg As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eErrorInLocalDeletion(szProfile, szFileName, szErrMsg)))

    End Sub

    Public Sub scanningDirectory(ByVal szProfile As String, ByVal szRemoteDirectory As String, ByVal bFromScheduler As Boolean, ByVal iPercentage As Integer)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eScanningDirectory(szProfile, szRemoteDirectory, bFromScheduler, iPercentage)))

    End Sub

    Public Function AddItemsToQueue(ByVal szProfile As String, ByVal arLst As ArrayList, ByVal szComment As String, ByVal iOperType As Integer)

        ' The caller clears its list once this returns, so the handler gets a copy.
        arLst = New ArrayList(arLst)
        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eAddItemsToQueue(szProfile, arLst, szComment, iOperType)))

    End Function

    Public Function SubFolderCreated(ByVal szProfile As String, ByVal szSubFolderName As String)

        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eSubFolderCreated(szProfile, szSubFolderName)))

    End Function

    Public Function ScanningCompleted(ByVal szprofile As String, ByVal m_hsDownloadFile As Hashtable, ByVal iTDownload As Long, ByVal iTUpload As Long, ByVal arLstReplaceUpload As ArrayList, ByVal arLstReplaceDownload As ArrayList, ByVal m_arrDeleteLocal As ArrayList, ByVal m_arrDeleteRemote As ArrayList)

        ' Unlike AddItemsToQueue, the hashtable and the lists are passed as they are, so the
        ' handler reads the same objects as the scanning thread when it runs later.
        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() RaiseEvent eScanningCompleted(szprofile, m_hsDownloadFile, iTDownload, iTUpload, arLstReplaceUpload, arLstReplaceDownload, m_arrDeleteLocal, m_arrDeleteRemote)))

    End Function

    Public Function GetHashofDownloadFile(ByVal szprofile As String) As Hashtable
        ' Reading it disables the tab's Continue button, so it is read on the main window's thread.
        Return ModuleMain.gfrm_main.Invoke(New Func(Of Hashtable)(Function() ModuleMain.gfrm_main.GetHashofDownloadFile(szprofile)))
    End Function

    Public Function GetTotalDownload(ByVal szprofile As String) As Long

        ' This getter and the ones below call the main window directly on the calling thread, with
        ' no Invoke, unlike GetHashofDownloadFile.
        Return ModuleMain.gfrm_main.GetTotalDownloadSize(szprofile)

    End Function

    Public Function GetTotalUpload(ByVal szprofile As String) As Long

        Return ModuleMain.gfrm_main.GetTotalUploadSize(szprofile)

    End Function

    Public Function GetReplaceUploadArray(ByVal szprofile As String) As ArrayList

        Return ModuleMain.gfrm_main.GetReplaceUploadArray(szprofile)

    End Function

    Public Function GetReplaceDownloadArray(ByVal szprofile As String) As ArrayList

        Return ModuleMain.gfrm_main.GetReplaceDownloadArray(szprofile)

    End Function

    Public Function GetDeleteFolderListForLocal(ByVal szprofile As String) As ArrayList

        Return ModuleMain.gfrm_main.GetDeleteFolderListForLocal(szprofile)

    End Function

    Public Function GetDeleteFolderListForRemote(ByVal szprofile As String) As ArrayList

        Return ModuleMain.gfrm_main.GetDeleteFolderListForRemote(szprofile)

    End Function

    Public Function DisableStopButton(ByVal szprofile As String)

        ' Queued like the relays above, so the worker continues before the button changes.
        ModuleMain.gfrm_main.BeginInvoke(New MethodInvoker(Sub() ModuleMain.gfrm_main.DisableStopButton(szprofile)))

    End Function

    ''' <summary>
    ''' A label whose text a worker thread sets (the percentage of a profile's row, the status of
    ''' Compare Files). Mono redraws a control safely only on the thread that made it, so the text
    ''' is handed to that thread.
    ''' </summary>
    Friend Class cProgressLabel
        Inherits System.Windows.Forms.Label

        ''' <summary>
        ''' Reads return MyBase.Text on any thread, so just after a worker sets the text, the old
        ''' text can still be returned until the queued SetText has run.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' InvokeRequired is False on the creating thread, and also before the control's
                ' handle exists; in both cases the text is set directly.
                If InvokeRequired Then BeginInvoke(New Action(Of String)(AddressOf SetText), value) Else SetText(value)
            End Set
        End Property

        ''' <summary>
        ''' Writing MyBase.Text here, not Me.Text, keeps the marshalled call from going through the
        ''' overridden setter again.
        ''' </summary>
        Private Sub SetText(ByVal value As String)
            MyBase.Text = value
        End Sub
    End Class

End Class
End Namespace
