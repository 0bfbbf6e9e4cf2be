' Loads and saves the general FTP settings (timeouts, login retries, resume and safe-transfer
' switches) under a fixed key in the current user's registry. GetGeneralFTPSetting creates the key
' when it is absent, writes a default for each missing value and returns what it found or wrote.
' SetFTPSetting copies the given settings into g_FTPSetting and then writes every field back.
' Booleans are stored as 1 or 0, and the reader converts them back, so the two methods must keep
' the same value names.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Namespace AutoFTPManager
Module modFTPSetting

    Public Structure FTPGeneralSetting
        Dim iServerTimout As Int32 'Server timeout
        Dim iDataTransferTimout As Int32 'Data transfer timeout
        Dim iLoginRetries As Int32 'LoginRetries
        Dim bResumeUpload As Boolean 'Resume Upload
        Dim bResumeDownload As Boolean 'Resume Download
        Dim bUseSafeTransfer As Boolean 'Use safe transfer
    End Structure

    ''' <summary>
    ''' Both methods open or create this key under HKEY_CURRENT_USER, so settings are per user.
    ''' </summary>
    Public Const FTP_REGISTRY_PATH As String = "Software\Auto FTP Manager\Settings\FTP"

    Private Const SERVER_TIMEOUT As String = "Server Timeout" 'Default server timeout 60 seconds
    Private Const DATA_TRANSFER_TIMEOUT As String = "Data Transfer Timeout" 'Default Data transfer timeout 50 seconds
    Private Const LOGIN_RETRIES As String = "Login Retries" 'Default login retries 2
    Private Const RESUME_UPLOAD As String = "Resume Upload" 'Resume from previous upload. by default applied
    Private Const RESUME_DOWNLOAD As String = "Resume Download" 'Resume From Previous download by default applied
    ''' <summary>
    ''' The quoted text is the registry value name actually stored. Changing it would leave earlier
    ''' saved values unread, and they would fall back to their defaults.
    ''' </summary>
    Private Const USE_SAFE_TRANSFER As String = "Use Sate Transfer" 'Use safe transfer, by default applied

    ''' <summary>
    ''' SetFTPSetting assigns this field. GetGeneralFTPSetting returns its result without storing it
    ''' here.
    ''' </summary>
    Public g_FTPSetting As FTPGeneralSetting
    Public Function GetGeneralFTPSetting() As FTPGeneralSetting
        Try
            Dim ObjFTPSetting As New FTPGeneralSetting
            Dim enc As New cEncryption

            ' The key is opened writable because missing values are written back with defaults
            ' during the read.
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(FTP_REGISTRY_PATH, True)
            If key Is Nothing Then key = Registry.CurrentUser.CreateSubKey(FTP_REGISTRY_PATH)

            If key.GetValue(SERVER_TIMEOUT) Is Nothing Then
                key.SetValue(SERVER_TIMEOUT, 60)
                ObjFTPSetting.iServerTimout = 60
            Else
                ' The stored object is converted to Int32 implicitly. This works for an integer
                ' value and also for numeric text, which is how SetFTPSetting's Val results end up
                ' stored.
                ObjFTPSetting.iServerTimout = key.GetValue(SERVER_TIMEOUT)
            End If

            If key.GetValue(LOGIN_RETRIES) Is Nothing Then
                key.SetValue(LOGIN_RETRIES, 2)
                ObjFTPSetting.iLoginRetries = 2
            Else
                ObjFTPSetting.iLoginRetries = key.GetValue(LOGIN_RETRIES)
            End If
            If key.GetValue(DATA_TRANSFER_TIMEOUT) Is Nothing Then
                key.SetValue(DATA_TRANSFER_TIMEOUT, 50)
                ObjFTPSetting.iDataTransferTimout = 50
            Else
                ObjFTPSetting.iDataTransferTimout = key.GetValue(DATA_TRANSFER_TIMEOUT)
            End If
            If key.GetValue(RESUME_UPLOAD) Is Nothing Then
                key.SetValue(RESUME_UPLOAD, 1)
                ObjFTPSetting.bResumeUpload = True
            Else
                ' A stored 1 converts to True and 0 to False.
                ObjFTPSetting.bResumeUpload = key.GetValue(RESUME_UPLOAD)
            End If
            If key.GetValue(RESUME_DOWNLOAD) Is Nothing Then
                key.SetValue(RESUME_DOWNLOAD, 1)
                ObjFTPSetting.bResumeDownload = True
            Else
                ObjFTPSetting.bResumeDownload = key.GetValue(RESUME_DOWNLOAD)
            End If
            If key.GetValue(USE_SAFE_TRANSFER) Is Nothing Then
                key.SetValue(USE_SAFE_TRANSFER, 1)
                ObjFTPSetting.bUseSafeTransfer = True
            Else
                ObjFTPSetting.bUseSafeTransfer = key.GetValue(USE_SAFE_TRANSFER)
            End If
            key.Close()

            ' If anything above throws, the error dialog is shown and the function returns a
            ' zeroed structure, with timeouts and retries at 0 and every switch False.
            Return ObjFTPSetting
        Catch ex As Exception

            Dim frmBug As New frmSendError

            With frmBug
                .FormNameForBug = "modFTPSetting"
                .SubroutineNameForBug = "GetGeneralFTPSetting"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With

            frmBug.ShowDialog()
        End Try
    End Function

    Public Function SetFTPSetting(ByVal objFTPSetting As FTPGeneralSetting)
        Try
            ' The in-memory copy is updated before the registry write, so it holds the new values
            ' even if the write fails.
            g_FTPSetting = objFTPSetting
            Dim enc As New cEncryption

            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(FTP_REGISTRY_PATH, True)
            If key Is Nothing Then key = Registry.CurrentUser.CreateSubKey(FTP_REGISTRY_PATH)

            ' Val returns a Double. RegistryKey.SetValue stores a non-Int32 number as its text
            ' form, which GetGeneralFTPSetting converts back to Int32.
            key.SetValue(SERVER_TIMEOUT, Val(objFTPSetting.iServerTimout))
            key.SetValue(DATA_TRANSFER_TIMEOUT, Val(objFTPSetting.iDataTransferTimout))
            key.SetValue(LOGIN_RETRIES, Val(objFTPSetting.iLoginRetries))
            ' Each Boolean is written as 1 or 0, the same form the reader's defaults use.
            If objFTPSetting.bResumeUpload Then
                key.SetValue(RESUME_UPLOAD, 1)
            Else
                key.SetValue(RESUME_UPLOAD, 0)
            End If
            If objFTPSetting.bResumeDownload Then
                key.SetValue(RESUME_DOWNLOAD, 1)
            Else
                key.SetValue(RESUME_DOWNLOAD, 0)
            End If
            If objFTPSetting.bUseSafeTransfer Then
                key.SetValue(USE_SAFE_TRANSFER, 1)
            Else
                key.SetValue(USE_SAFE_TRANSFER, 0)
            End If
            key.Close()

        Catch ex As Exception

            Dim frmBug As New frmSendError

            With frmBug
                .FormNameForBug = "modFTPSetting"
                .SubroutineNameForBug = "SetFTPSetting"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source

            End With
            frmBug.ShowDialog()
        End Try
    End Function
End Module
End Namespace
