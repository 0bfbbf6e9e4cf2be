' Lets the user start a backup or a restore of one profile, each through its own modal wizard that
' is given the profile name. While a wizard is open, the profile is shown with its active icon in
' the main form's tree, and it is set back to inactive once the wizard closes. A completion
' message appears only if the wizard reports completion. The shared counter iCnt counts
' side-button presses on the Backup button and is reset after each wizard run. A helper rebuilds
' the backup record file, keeping remote entries and local entries whose .cab file still exists.
Option Strict On
Option Explicit On 

Imports AutoFTPManager.AFMProfileFunctions

Namespace AutoFTPManager
Public Class frmSiteBackUp

    ''' <summary>
    ''' Profile name given to the constructor; it may be Nothing or empty, in which case the backup
    ''' button derives it from the main form's selection.
    ''' </summary>
    Private szProfileName As String
    Private iCnt As Integer
    Private bYes As Boolean = False

    Sub New(ByVal szProfName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        szProfileName = szProfName
    End Sub

    Private Function ShowCredits() As Object
        MsgBox("Project Manager" & vbCrLf & "    -Alex Morgan" & vbCrLf & vbCrLf & _
                      "Project Leader" & vbCrLf & "    -Jordan Ellis" & vbCrLf & vbCrLf & _
                      "Developers" & vbCrLf & "    -Casey Brooks" & vbCrLf & _
                      "    -Taylor Reed" & vbCrLf & _
                      "    -Sam Whitley" & vbCrLf & "    -Riley Stone" & vbCrLf & "    -Jamie Clarke" & vbCrLf & vbCrLf & _
                      "Quality Analysts" & vbCrLf & "    -Drew Palmer" & vbCrLf & "    -Avery Quinn" & vbCrLf & vbCrLf & _
                      "Installation" & vbCrLf & "    -Robin Frost" & vbCrLf _
                      , MsgBoxStyle.Information, _
        "    Auto FTP Manager 1.1 Credits")

    End Function

    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        ' Both Nothing and "" fall back to the description of the node selected in the main form's
        ' tree, mapped back to a profile name.
        If szProfileName Is Nothing Then szProfileName = modProfile.GetProfileNameForDesc(gfrm_main.trvProfiles.SelectedNode.Text)
        If szProfileName = "" Then szProfileName = modProfile.GetProfileNameForDesc(gfrm_main.trvProfiles.SelectedNode.Text)
        Dim myfrmBackupWizard As New frmBackupWizard(szProfileName)
        myfrmBackupWizard.Owner = Me

        ' The icon is switched before ShowDialog blocks and switched back after it returns, so it
        ' stays active for as long as the wizard is open.
        gfrm_main.setActiveProfileIcon(modProfile.GetProfileDescForName(szProfileName))
        myfrmBackupWizard.ShowDialog(Me)

        ' m_bCompleted is read only after the modal dialog has closed, so it reflects the wizard's
        ' final state.
        If myfrmBackupWizard.m_bCompleted Then
            Call modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.SITE_BACKUP_COMPLETED, Me)
        End If
        ' Restarts the credits counter so presses made before the wizard ran do not carry over.
        iCnt = 0
        gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfileName))
    End Sub

    Private Sub btnStartBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click

        Dim myfrmRestoreWizard As New frmRestorationWizard(szProfileName)

        gfrm_main.setActiveProfileIcon(modProfile.GetProfileDescForName(szProfileName))

        myfrmRestoreWizard.Owner = Me

        myfrmRestoreWizard.ShowDialog(Me)

        If myfrmRestoreWizard.m_bCompleted Then
            Call modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.SITE_RESTORE_COMPLETED, Me)

        End If
        iCnt = 0
        gfrm_main.setInActiveProfileIcon(modProfile.GetProfileDescForName(szProfileName))

    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        MyBase.OnClosing(e)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Call modProfile.SetHelpString(Me, "StartingBackupWizard.htm")
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each XButton2 press adds one to iCnt; on the tenth press the credits box appears and the
    ''' count starts again from zero.
    ''' </summary>
    Private Sub btnBackup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBackup.MouseDown
        Try
            If e.Button = MouseButtons.XButton2 Then
                iCnt += 1
            End If
            If iCnt = 10 Then
                ShowCredits()
                iCnt = 0
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads every backup record, keeps the usable ones in an array, then rewrites the record file
    ''' with only those.
    ''' </summary>
    Private Function RefreshBackupList() As Object
        Try
            Dim backupArr() As structBackupInfo
            Dim backupClass As New clsBackupFileHandling
            Dim objList As New ArrayList

            Dim ctr As Integer = 0
            Dim backupInfo As structBackupInfo

            'Loop and mantain new structure
            While 0 = 0
                ' The loop stops at the first record whose label is Nothing, which marks the end
                ' of the records.
                backupInfo = backupClass.readBackupRecord()

                If backupInfo.szBackupLabel Is Nothing Then
                    backupClass.closeBackupFile()
                    Exit While
                End If

                'Check if file exists
                If Not backupInfo.bRemoteBackup Then
                    Dim filename As String
                    ' Adds a backslash only when needed; "D:\Bk" with label "Site1" gives
                    ' "D:\Bk\Site1.cab", and "D:\Bk\" gives the same result.
                    If backupInfo.szDestination.EndsWith("\") Then
                        filename = backupInfo.szDestination & backupInfo.szBackupLabel
                    Else
                        filename = backupInfo.szDestination & "\" & backupInfo.szBackupLabel
                    End If
                    filename = filename & ".cab"

                    If System.IO.File.Exists(filename) Then
                        'Save in array
                        If backupArr Is Nothing Then
                            ReDim backupArr(0)
                        Else
                            ' The array grows by one slot per kept record; with Length 2, ReDim
                            ' Preserve to upper bound 2 keeps slots 0 and 1 and the new record
                            ' goes into slot 2.
                            ReDim Preserve backupArr(backupArr.Length)
                        End If
                        backupArr(backupArr.Length - 1) = backupInfo
                    Else
                        '**Do Nothing as this backup is not there, however since we do not ask the user we should not
                        'remove it from the backupinfo.bkf file, this info could be important and the user may choose to 
                        'insert the corresponding disk
                    End If
                Else
                    'Save in array
                    If backupArr Is Nothing Then
                        ReDim backupArr(0)
                    Else
                        ' Remote backups are kept without any file check, because no local .cab
                        ' path applies to them.
                        ReDim Preserve backupArr(backupArr.Length)
                    End If
                    backupArr(backupArr.Length - 1) = backupInfo
                End If
            End While
            backupClass.closeBackupFile()


            'Create new backupinfo.bkf
            If backupArr Is Nothing Then Exit Function
            If backupArr.Length = 0 Then Exit Function

            'Delete backupinfo.bkf
            If System.IO.File.Exists(Application.StartupPath & "\backupinfo.bkf") Then
                System.IO.File.Delete(Application.StartupPath & "\backupinfo.bkf")
            End If

            backupClass = New clsBackupFileHandling
            For ctr = 0 To backupArr.Length - 1
                If Not backupArr(ctr).szBackupLabel Is Nothing Then
                    backupClass.writeBackupRecord(backupArr(ctr))
                End If
            Next
            backupClass.closeBackupFile()

        Catch ex As Exception
            ' Errors that IsGenIOException accepts end the refresh quietly; any other error opens
            ' frmSendError with the form and routine names, message, stack trace and source, and
            ' Errn set to -1.
            If IsGenIOException(ex) Then
                Exit Function
            Else
                Dim frmObj As New frmSendError
                With frmObj
                    .FormNameForBug = "frmsitebackup"
                    .SubroutineNameForBug = "RefreshBackupList"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmObj.ShowDialog()
            End If
        End Try
    End Function

End Class
End Namespace
