Imports System
Imports System.Collections
Imports Microsoft.Win32
Imports System.IO

Namespace AutoFTPManager
Public Module modBackupDeclaration
    Public Structure structBackupInfo
        ''' <summary>
        ''' A label of Nothing from readBackupRecord ends the reading loop, so a stored record needs
        ''' a label to be seen.
        ''' </summary>
        Dim szBackupLabel As String
        Dim szProfileName As String

        'string to store the description typed in by the user.
        'This field is meant to store any additional info typed by the user. 
        Dim szDescription As String

        'A string specifying the date and time of backup.
        Dim szDate As String

        Dim bRemoteBackup As Boolean

        'A local path.
        Dim szDestination As String

        Dim bCompressed As Boolean

        ' TO store whether the backup operation was successful or not.
        Dim szStatus As String

        Dim bFolder As Boolean

        Dim infoFiles As structFiles
        Dim overwriteflag As Boolean

    End Structure
    Public Structure structFiles
        Dim iNoOfFiles As Integer
        Dim arLstFileNames As ArrayList
    End Structure
    ''' <summary>
    ''' Declares no return type and returns no value, so callers always get Nothing.
    ''' </summary>
    Function modDeleteBackupEntries(ByVal szProfileName As String)
        Dim bRewriting As Boolean = False
        Try
            Dim arBackupInfo() As structBackupInfo
            Dim objRdrWrtr As New clsBackupFileHandling
            Dim i As Integer
            Dim recordinfo As structBackupInfo
            i = 0
            While True
                recordinfo = objRdrWrtr.readBackupRecord()
                If recordinfo.szBackupLabel Is Nothing Then
                    objRdrWrtr.closeBackupFile()
                    Exit While
                End If
                ' Records of the given profile are dropped and every other record is kept. Names
                ' are lowered first, so "Site" and "site" count as the same profile. A record
                ' whose profile name is Nothing throws here.
                If String.Compare(szProfileName.ToLower, recordinfo.szProfileName.ToLower) <> 0 Then
                    If arBackupInfo Is Nothing Then
                        ReDim arBackupInfo(0)
                    Else
                        ReDim Preserve arBackupInfo(arBackupInfo.Length)
                    End If
                    arBackupInfo(arBackupInfo.Length - 1) = recordinfo
                End If
            End While
            objRdrWrtr.closeBackupFile()

            ' When no record survives, the file is only deleted and nothing is written.
            If arBackupInfo Is Nothing = True Then
                'That menas no entries are present in the backup  file
                If File.Exists(Application.StartupPath & "\" & "backupinfo.bkf") Then
                    File.Delete(Application.StartupPath & "\" & "backupinfo.bkf")
                End If
                Exit Function
            ElseIf arBackupInfo.Length = 0 Then
                If File.Exists(Application.StartupPath & "\" & "backupinfo.bkf") Then
                    File.Delete(Application.StartupPath & "\" & "backupinfo.bkf")
                End If
                Exit Function
            End If
            ' All records have been read and the reader closed before the file is removed, because
            ' the kept records are written back to the same file name.
            bRewriting = True
            If File.Exists(Application.StartupPath & "\" & "backupinfo.bkf") Then
                File.Delete(Application.StartupPath & "\" & "backupinfo.bkf")
            End If
            For i = 0 To arBackupInfo.Length - 1
                If arBackupInfo(i).szBackupLabel Is Nothing = False Then
                    objRdrWrtr.writeBackupRecord(arBackupInfo(i))
                End If
            Next
            objRdrWrtr.closeBackupFile()
        Catch ex As Exception
            ' I/O-type failures are ignored without any message, except while the kept records
            ' are being written back, when they are passed on to the caller. Anything else opens
            ' the error report form.
            If IsGenIOException(ex) = True Then
                If bRewriting Then Throw
            Else
                Dim frmBug As New frmSendError
                With frmBug
                    .FormNameForBug = "modBackupDeclaration"
                    .SubroutineNameForBug = "modDeleteBackupEntries"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmBug.ShowDialog()
            End If
        End Try
    End Function
   
End Module
End Namespace
