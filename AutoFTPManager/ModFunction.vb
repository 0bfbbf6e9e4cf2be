Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions


Namespace AutoFTPManager
Module ModFunction
      Public Structure structTimeZone
        Dim m_iTimeZonetype As Int32
        Dim m_itimeZoneValue As Int32
    End Structure

    Public Function GetSTString(ByVal MsgID As AFM_Message.AFM_Messages) As String
        Return AFM_Message.cAFM_Msg_Manager.GetString(MsgID)
    End Function

    Public Function GetStringForOperation() As String
        Return ""
    End Function


    Public Const RETRY_COUNT As Integer = 10
    Public Const m_strnobackuplabel As String = "No Backup present"
    Public m_itasknumberforbackup As Int16 = -1
    Public m_iBackupRestoreFlag As Int16 = -1
    Public Const m_ftpstring As String = "ftp://"
    Public Function SetBackHostname(ByVal txthostname As String) As String
        Try

            If txthostname.ToString.Trim.Length > 0 Then
                If txthostname.ToString.Trim.StartsWith(m_ftpstring) = False Then
                    txthostname = m_ftpstring & txthostname
                End If

            End If
            Return txthostname

        Catch eX As Exception
        End Try
    End Function
    Public Function SetHostname(ByVal txthostname As String) As String
        Try
            If txthostname.Trim.Length > 0 Then
                If txthostname.ToString.Trim.StartsWith(m_ftpstring) = True Then
                    txthostname = txthostname.Substring(txthostname.ToString.Trim.IndexOf(m_ftpstring) + m_ftpstring.Length)
                End If
            End If
            Return txthostname
        Catch eX As Exception

        End Try
    End Function
    ''' <summary>
    ''' Acts only when m_itasknumberforbackup holds a thread index. When that thread's operation is
    ''' a backup and the explicit active profile list is non-empty, it removes the profile named in
    ''' the second task field. The index is reset to -1 on every handled path, including after an
    ''' exception.
    ''' </summary>
    Public Function RemoveBackupFromActivatedProfile(ByVal sTaskFields() As String)
        Try
            If m_itasknumberforbackup = -1 Then
            Else
                If modThreading.oThreading.oThreadInfos(m_itasknumberforbackup).m_iOperation = AutoFTPManager.modFTPDecl.Operations.OPER_BACKUP Then
                    If oExplicitActiveProfiles Is Nothing Then
                    Else
                        If oExplicitActiveProfiles.Length > 0 Then
                            modThreading.RemoveFromExplicitActivatedProfiles(sTaskFields(1))
                        End If
                    End If
                End If
                m_itasknumberforbackup = -1
            End If
        Catch eX As Exception
            m_itasknumberforbackup = -1
        End Try
    End Function

    Public Function CheckHostNameForRegularExpression(ByVal sHostName As String) As Boolean
        Try
            If sHostName.IndexOf(m_ftpstring) <> -1 Then
                sHostName = sHostName.Substring(sHostName.IndexOf(m_ftpstring) + m_ftpstring.Length)
            End If
            ' The name must end with a letter or digit. It may contain letters, digits and any of
            ' - . _ @ before that, so "my-host.com" and "a" pass but "host-" fails.
            Dim hostNamePattern As New Regex("^([a-zA-Z0-9]*)(([-\._@a-zA-Z0-9])*)([a-zA-Z]|[0-9])$")
            Dim ipAddressPattern As New Regex("^(([0-9]{1,3})\.([0-9]{1,3})\.([0-9]{1,3})\.([0-9]{1,3}))$")
            
            ' A string made only of digits and dots must be a dotted address. Otherwise the
            ' general host-name pattern decides. An empty string matches neither pattern and gives
            ' False.
            Dim trailingNumberPattern As New Regex("^[\d.]+$")
            Dim trailingNumberMatch As Match = trailingNumberPattern.Match(sHostName)
            If ((trailingNumberMatch.Success)) Then
                If ((ipAddressPattern.Match(sHostName).Success)) Then
                    Return True
                Else

                    Return False
                End If
            Else
                Dim hostNameMatch As Match = hostNamePattern.Match(sHostName)
                If ((hostNameMatch.Success)) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch eX As Exception
            Dim frmSendBug As New frmSendError

            With frmSendBug
                .FormNameForBug = "frmQuickCOnnect"
                .SubroutineNameForBug = "btnOk_Click"
                .ErrDescriptionForBug = eX.Message
                .Errn = -1
                .ErrStacktrace = eX.StackTrace
                .Errp = eX.Source
            End With

            frmSendBug.ShowDialog()

        End Try
    End Function

    Public Function AppendDateAndtime(ByVal szfilename As String) As String
        Try
            Dim sztime As String = Format(Now, "MM/dd/yyyy hh:mm tt")
            ' The stamp is month-day-year, a space, then hours (0 to 23), minutes and seconds
            ' joined by hyphens, none zero-padded. It holds no slashes or colons, which Windows
            ' file names do not allow.
            sztime = (CStr(Now.Date.Month) & "-" & CStr(Now.Date.Day) & "-" & CStr(Now.Date.Year) & " " & CStr(Now.TimeOfDay.Hours) & "-" & CStr(Now.TimeOfDay.Minutes) & "-" & CStr(Now.TimeOfDay.Seconds))
            ' The stamp goes before the last dot, so "log.txt" becomes "log <stamp>.txt". A name
            ' without a dot throws here and ends in the error dialog with Nothing returned.
            szfilename = szfilename.Substring(0, szfilename.LastIndexOf(".")) & " " & sztime & szfilename.Substring(szfilename.LastIndexOf("."))
            Return szfilename

        Catch eX As Exception
            Dim frmSendBug As New frmSendError
            With frmSendBug
                .FormNameForBug = "ModFunction"
                .SubroutineNameForBug = "AppendDateAndtime "
                .ErrDescriptionForBug = eX.Message
                .Errn = -1
                .ErrStacktrace = eX.StackTrace
                .Errp = eX.Source
            End With
            frmSendBug.ShowDialog()

        End Try
    End Function

    Public Function AppendDateAndtimeToFolder(ByVal szfilename As String) As String
        Try
            Dim sztime As String = Format(Now, "MM/dd/yyyy hh:mm tt")
            sztime = (CStr(Now.Date.Month) & "-" & CStr(Now.Date.Day) & "-" & CStr(Now.Date.Year) & " " & CStr(Now.TimeOfDay.Hours) & "-" & CStr(Now.TimeOfDay.Minutes) & "-" & CStr(Now.TimeOfDay.Seconds))
            ' For folders the stamp is simply appended after a space, with no extension handling.
            szfilename = (szfilename & " " & sztime)
            Return szfilename

        Catch eX As Exception
            Dim frmSendBug As New frmSendError
            With frmSendBug
                .FormNameForBug = "ModFunction"
                .SubroutineNameForBug = "AppendDateAndtime "
                .ErrDescriptionForBug = eX.Message
                .Errn = -1
                .ErrStacktrace = eX.StackTrace
                .Errp = eX.Source
            End With
            frmSendBug.ShowDialog()

        End Try
    End Function

    ''' <summary>
    ''' Rebases a local path under a new folder that shares its parent.
    ''' </summary>
    Public Function GetAppendedFolderName(ByVal sLocalPath As String, ByVal szremotefoldername As String) As String
        Try
            Dim iIndex As Int32
            ' strtemp is the parent part of the new folder name, taken up to its last backslash.
            Dim strtemp As String = szremotefoldername.Substring(0, szremotefoldername.LastIndexOf("\"))
            iIndex = sLocalPath.IndexOf(strtemp)
            ' This finds the backslash that ends the first folder below that parent in the local
            ' path. With new folder "D:\Out\Copy" and local path "D:\Out\Src\a\b.txt", strtemp is
            ' "D:\Out" and the search starts at index 7, finding index 10.
            iIndex = sLocalPath.IndexOf("\", iIndex + 1 + strtemp.Length)
            ' In the example above, the result is "D:\Out\Copy" followed by "\a\b.txt", giving
            ' "D:\Out\Copy\a\b.txt".
            sLocalPath = szremotefoldername & sLocalPath.Substring(iIndex)
            Return sLocalPath


        Catch eX As Exception
            Dim frmSendBug As New frmSendError
            With frmSendBug
                .FormNameForBug = "ModFunction"
                .SubroutineNameForBug = "AppendDatGetAppendedFolderNameeAndtime "
                .ErrDescriptionForBug = eX.Message
                .Errn = -1
                .ErrStacktrace = eX.StackTrace
                .Errp = eX.Source
            End With
            frmSendBug.ShowDialog()

        End Try
    End Function

    ''' <summary>
    ''' Minutes are whole, and seconds are not padded, so 125 gives "0 :2:5".
    ''' </summary>
    Public Function GetMinuteSeconds(ByVal iSeconds As Int32) As String
        Return "0 :" & Fix(iSeconds / 60).ToString & ":" & (iSeconds Mod 60).ToString


    End Function

    ''' <summary>
    ''' Minutes are read before the first colon. Seconds are read from two characters past it, so
    ''' "5: 30" gives 5 * 60 + 30 = 330.
    ''' </summary>
    Public Function GetSecondsFromTime(ByVal sztime As String) As Integer
        Dim iAfterColon As Integer
        Dim sBeforeColon As String
        sBeforeColon = sztime.Substring(0, (sztime.IndexOf(":")))
        iAfterColon = sztime.IndexOf(":") + 1
        Return (Convert.ToInt16(sBeforeColon) * 60) + (Convert.ToInt16(sztime.Substring((iAfterColon + 1))))
    End Function
    ''' <summary>
    ''' Takes minutes and returns hours and minutes, with minutes not padded, so 135 gives "2:15"
    ''' and 65 gives "1:5".
    ''' </summary>
    Public Function GetHHMMFromString(ByVal iMinutes As Int32) As String
        Return Fix(iMinutes / 60).ToString & ":" & (iMinutes Mod 60).ToString
    End Function

    Public Function TrimFilename(ByVal szFilename As String) As String
        Try
            Dim iindex As Int32
            iindex = szFilename.LastIndexOf(".")
            ' Keeps everything up to the last "/" and the extension from the last dot. Only
            ' leading white space is removed from the name between them, so "dir/  a.txt" becomes
            ' "dir/a.txt". A name without a dot throws and shows the error dialog.
            Return szFilename.Substring(0, (szFilename.LastIndexOf("/") + 1)) & szFilename.Substring(szFilename.LastIndexOf("/") + 1, (iindex - szFilename.LastIndexOf("/") - 1)).TrimStart & szFilename.Substring(iindex)


        Catch eX As Exception
            Dim frmSignUp As New frmSendError
            With frmSignUp
                .FormNameForBug = "modfunction"
                .SubroutineNameForBug = "TrimFilename"
                .ErrDescriptionForBug = eX.Message
                .Errn = -1
                .ErrStacktrace = eX.StackTrace
                .Errp = eX.Source

            End With
            frmSignUp.ShowDialog()

        End Try
    End Function
End Module
End Namespace
