' Connects the events of the shared cThreading instance to a module-level list of explicitly
' activated profiles, oExplicitActiveProfiles. When a task is invoked, its profile and operation
' are appended to the list. When a thread finishes, its profile is removed and the thread is
' stopped, and state updates are passed on to the main form's profile list view. Each routine
' catches its own errors and shows the error-report dialog instead of rethrowing.
Option Strict Off
Option Explicit On

Namespace AutoFTPManager
Module modThreading
    Public WithEvents oThreading As cThreading = New cThreading
    ''' <summary>
    ''' Named mutexes, created without initial ownership; because they are named, any code or
    ''' process in the same session that opens the same name gets the same mutex.
    ''' </summary>
    Public g_ThreadRearrangeMutex As New System.Threading.Mutex(False, "WUMThreadRearrange")
    Public g_GetIndexofProfileMutex As New System.Threading.Mutex(False, "WUMGetIndexOfProfile")

    ''' <summary>
    ''' The thread name is mapped back to a profile; an empty result means the thread is not known
    ''' and nothing happens. The entry is removed before StopThread is called with False as its
    ''' third argument, and a ThreadAbortException still removes the entry.
    ''' </summary>
    Public Sub oThreading_eThreadFinished(ByVal sThreadName As String, ByVal sStateString As String) Handles oThreading.eThreadFinished
        Dim sProfileName As String
        Try
            sProfileName = oThreading.GetProfileName(sThreadName)
            If sProfileName <> "" Then
                RemoveFromExplicitActivatedProfiles(sProfileName)
                oThreading.StopThread(sProfileName, sStateString, False)
            End If
        Catch exAbort As System.Threading.ThreadAbortException
            RemoveFromExplicitActivatedProfiles(sProfileName)
        Catch ex As Exception
            RemoveFromExplicitActivatedProfiles(sProfileName)
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "oThreading_eThreadFinished"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Sub

    Public Sub oThreading_eUpdateMainForm(ByVal sProfileName As String, ByVal sStateString As String) Handles oThreading.eUpdateMainForm
        Try
            ' Forwards the new state text with Operations.OPER_NO to the main form's profile list
            ' update.
            g_oFrmMain.UpdateProfileLVbySched(False, sProfileName, sStateString, Operations.OPER_NO, True)
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "oThreading_eUpdateMainForm"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Sub

    Public Sub oThreading_eTaskInvoked(ByVal sProfileName As String, ByVal iOperationType As Operations) Handles oThreading.eTaskInvoked
        Try
            AddToExplicitActivatedProfiles(sProfileName, iOperationType)
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "oThreading_eTaskInvoked"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Grows the array by one and fills the new last slot: Nothing becomes a one-element array,
    ''' length 1 becomes 2, and length n becomes n + 1 through ReDim Preserve(n). No duplicate check
    ''' is made, so a profile invoked twice appears twice and needs two removals.
    ''' </summary>
    Public Sub AddToExplicitActivatedProfiles(ByVal sProfileName As String, ByVal iOperation As Operations)
        Try
            If oExplicitActiveProfiles Is Nothing Then
                ReDim oExplicitActiveProfiles(0)
            ElseIf oExplicitActiveProfiles.Length = 1 Then
                ReDim Preserve oExplicitActiveProfiles(1)
            Else
                ReDim Preserve oExplicitActiveProfiles(oExplicitActiveProfiles.Length)
            End If
            oExplicitActiveProfiles(UBound(oExplicitActiveProfiles)).m_sProfileName = sProfileName
            oExplicitActiveProfiles(UBound(oExplicitActiveProfiles)).m_iOperation = iOperation
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "AddToExplicitActivatedProfiles"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the first entry with this name by shifting later entries down one slot and
    ''' cutting the last: for [A, B, C], removing B gives [A, C, C] and then [A, C], returning 2.
    ''' Returns -1 when the list is empty or the name is absent, 0 when the last entry went and the
    ''' array became Nothing, and 0 after a caught error.
    ''' </summary>
    Public Function RemoveFromExplicitActivatedProfiles(ByVal sProfileName As String) As Integer
        Dim iLoop As Integer
        Dim iIndex As Integer
        Try
            iIndex = -1
            If oExplicitActiveProfiles Is Nothing Then
                Return -1
            End If
            For iLoop = LBound(oExplicitActiveProfiles) To UBound(oExplicitActiveProfiles)
                If oExplicitActiveProfiles(iLoop).m_sProfileName = sProfileName Then
                    iIndex = iLoop
                    Exit For
                End If
            Next
            If iIndex = -1 Then
                Return -1
            End If
            For iLoop = iIndex To UBound(oExplicitActiveProfiles) - 1
                oExplicitActiveProfiles(iLoop) = oExplicitActiveProfiles(iLoop + 1)
            Next
            ' Length 1 means the removed entry was the only one, so the array is set to Nothing,
            ' which IsExplicitlyActivatedProfile and GetActiveCount treat as empty.
            If oExplicitActiveProfiles.Length = 1 Then
                oExplicitActiveProfiles = Nothing
            ElseIf oExplicitActiveProfiles.Length = 2 Then
                ReDim Preserve oExplicitActiveProfiles(0)
            Else
                ReDim Preserve oExplicitActiveProfiles(oExplicitActiveProfiles.Length - 2)
            End If
            If oExplicitActiveProfiles Is Nothing Then
                Return 0
            End If
            Return oExplicitActiveProfiles.Length
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "RemoveFromExplicitActivatedProfiles"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Linear search over all entries with the = string comparison; a caught error returns False.
    ''' </summary>
    Public Function IsExplicitlyActivatedProfile(ByVal sProfileName As String) As Boolean
        Dim iLoop As Integer
        Try
            If oExplicitActiveProfiles Is Nothing Then
                Return False
            End If
            For iLoop = LBound(oExplicitActiveProfiles) To UBound(oExplicitActiveProfiles)
                If oExplicitActiveProfiles(iLoop).m_sProfileName = sProfileName Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "IsExplicitlyActivatedProfile"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Each array element is one activation, so duplicates are counted; an empty list is Nothing
    ''' and counts 0.
    ''' </summary>
    Public Function GetActiveCount() As Integer
        Try
            If oExplicitActiveProfiles Is Nothing Then
                Return 0
            End If
            Return oExplicitActiveProfiles.Length
        Catch ex As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modThreading"
                .SubroutineNameForBug = "GetActiveCount"
                .ErrDescriptionForBug = ex.Message()
                .Errn = -1
                .ErrStacktrace = ex.StackTrace()
                .Errp = ex.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Function
End Module
End Namespace
