' Measures how many minutes an FTP server's file timestamps differ from local time, then compares
' local and remote file dates using that offset. getRemoteTimeBias, or one of the two setters,
' must run first. It stores the offset in m_iDiffMin, passes it to the engine's SetTimeBias and
' sets m_bTimeBiasDetected, which the compare methods check before working. Differences smaller
' than the configured tolerance in minutes are reported as equal.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

Namespace AutoFTPManager
Public Class clsTimeBiasDetector

    ''' <summary>
    ''' Tolerance in minutes, taken from the general setting m_iIgnoreSynchTimeDiff. Only
    ''' getRemoteTimeBias and SetTimeBiasToUSerSpecifiedValue load it, so it stays 0 until one of
    ''' them runs.
    ''' </summary>
    Private IGNORE_TIME_BIAS As Integer
    ''' <summary>
    ''' Minutes to add to a local time to get the server's time; -1 is also written after a failed
    ''' detection.
    ''' </summary>
    Private m_iDiffMin As Integer = -1
    Public m_bTimeBiasDetected As Boolean = False

#Region "public functions"

#Region "TimeBias detected "

    ''' <summary>
    ''' Uploads an empty probe file and reads back its listed date to derive the offset. Returns
    ''' Nothing on success. On an FTP or IO failure it resets the offset to -1, tells the engine no
    ''' bias is set, and returns the exception message.
    ''' </summary>
    Public Function getRemoteTimeBias(ByVal objFTP As CSocksFTPEngine, ByVal objDir As cFTPDirList, ByVal szFileName As String) As String  'get the remote time bias of the FTP server
        Dim objWriter As System.IO.StreamWriter
        Dim udtGeneralSettings As frmSettings.udtGeneralSettings
        Try

            udtGeneralSettings = modUtilFuns.RegGetGeneralSettings()
            IGNORE_TIME_BIAS = udtGeneralSettings.m_iIgnoreSynchTimeDiff

            ' Spaces are removed so the probe name is a single token for both the upload and the
            ' listing lookup.
            szFileName = szFileName.Replace(" ", "")
            szFileName = szFileName & ".AFM"
            ' Any earlier probe is deleted first, so Create makes a fresh file whose write time is
            ' now.
            If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\" & szFileName) = True Then System.IO.File.Delete(System.Windows.Forms.Application.StartupPath & "\" & szFileName)
            objWriter = New System.IO.StreamWriter(New System.IO.FileStream(System.Windows.Forms.Application.StartupPath & "\" & szFileName, System.IO.FileMode.Create))
            objWriter.Close()
            ' Sent as a binary transfer so the empty file reaches the server unchanged.
            objFTP.FileUpLoad(System.Windows.Forms.Application.StartupPath & "\" & szFileName, szFileName, modFTPDecl.FTPTransferType.TRANSFER_IMAGE)

            objDir = objFTP.GetDirectoryListing(szFileName)
            If objDir.Count <> 0 Then
                ' Only a case-insensitive name match is used; otherwise m_iDiffMin keeps its
                ' earlier value.
                If objDir.Item(1).m_sFileName.ToLower = szFileName.ToLower Then
                    m_iDiffMin = getDifference(objDir.Item(1).m_dtDate, System.Windows.Forms.Application.StartupPath & "\" & szFileName)
                End If
                ' Both copies of the probe are removed once the listing has been read.
                objFTP.FileDelete(szFileName)
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\" & szFileName) = True Then System.IO.File.Delete(System.Windows.Forms.Application.StartupPath & "\" & szFileName)
            End If

            'Set the time bias
            objFTP.SetTimeBias(m_iDiffMin, True)
            m_bTimeBiasDetected = True

        Catch objFtpException As FtpException
            m_iDiffMin = -1
            objFTP.SetTimeBias(m_iDiffMin, False)
            m_bTimeBiasDetected = False
            Return objFtpException.Message
        Catch objIOException As System.IO.IOException
            m_iDiffMin = -1
            objFTP.SetTimeBias(m_iDiffMin, False)
            m_bTimeBiasDetected = False
            Return objIOException.Message
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the stored offset in minutes, which is -1 after a failed detection.
    ''' </summary>
    Public Function getTimeBiasCalculated() As Integer
        Return Me.m_iDiffMin
    End Function

    ''' <summary>
    ''' Forces a zero offset on the engine and here, and marks the bias as set so comparisons can
    ''' run.
    ''' </summary>
    Public Function SetTimeBiasToZero(ByVal objFTP As  _
     CSocksFTPEngine, ByVal iMinutes As Integer) As Object


        objFTP.SetTimeBias(0, True)
        m_bTimeBiasDetected = True
        m_iDiffMin = 0
    End Function


    ''' <summary>
    ''' Uses a caller-supplied offset instead of detection, reloading the tolerance first so
    ''' comparisons use the current setting.
    ''' </summary>
    Public Function SetTimeBiasToUSerSpecifiedValue(ByVal objFTP As CSocksFTPEngine, ByVal iMinutes As Integer) As Object
        IGNORE_TIME_BIAS = modUtilFuns.RegGetGeneralSettings.m_iIgnoreSynchTimeDiff


        m_iDiffMin = iMinutes

        objFTP.SetTimeBias(iMinutes, True)
        m_bTimeBiasDetected = True
    End Function

#End Region

#Region "private functions"

#Region "getDifference"
    ''' <summary>
    ''' Returns the remote listing time minus the local file's last write time, in whole minutes.
    ''' Local seconds are cut off because the listing shows only minutes. Example: local 10:15:42
    ''' becomes 10:15, and remote 12:15 gives 120.
    ''' </summary>
    Private Function getDifference(ByVal dtRemote As Date, ByVal szLocalFileName As String) As Integer
        Dim dtLocal As Date
        Dim dtLocalTruncated As Date
        Dim dtLocalFile As Date
        Dim iMin, iHour, iDay, iMonth, iYear As Integer

        dtLocalFile = FileDateTime(szLocalFileName)

        dtLocalTruncated = New Date(dtLocalFile.Year, dtLocalFile.Month, dtLocalFile.Day, dtLocalFile.Hour, dtLocalFile.Minute, 0, 0)
        dtLocal = dtLocalTruncated
        iYear = CInt(DateDiff(DateInterval.Year, dtLocal, dtRemote))
        iMonth = CInt(DateDiff(DateInterval.Month, dtLocal, dtRemote))
        iDay = CInt(DateDiff(DateInterval.Day, dtLocal, dtRemote))
        iHour = CInt(DateDiff(DateInterval.Hour, dtLocal, dtRemote))
        iMin = CInt(DateDiff(DateInterval.Minute, dtLocal, dtRemote))
        Return iMin
    End Function

#End Region

    Public Function test() As Object
        Dim dtLocal As Date
        Dim dtRemote As Date
        Dim dtLocalTruncated As Date
        Dim iMin, iHour, iDay, iMonth, iYear As Integer

        dtLocal = New Date(2003, 12, 31, 10, 10, 10, 0)

        dtRemote = New Date(1885, 1, 1, 10, 10, 10, 0)

        iYear = CInt(DateDiff(DateInterval.Year, dtLocal, dtRemote))
        iMonth = CInt(DateDiff(DateInterval.Month, dtLocal, dtRemote))
        iDay = CInt(DateDiff(DateInterval.Day, dtLocal, dtRemote))
        iHour = CInt(DateDiff(DateInterval.Hour, dtLocal, dtRemote))
        iMin = CInt(DateDiff(DateInterval.Minute, dtLocal, dtRemote))

        dtLocalTruncated = New Date(dtLocal.Year, dtLocal.Month, dtLocal.Day, dtLocal.Hour, dtLocal.Minute, 0)
        dtRemote = DateAdd(DateInterval.Minute, iMin, dtLocalTruncated)
    End Function

    ''' <summary>
    ''' Returns -1 if the remote file is older, 1 if newer, and 0 if within tolerance. It also
    ''' returns 0 when no bias is set, since Nothing converts to 0 for Integer.
    ''' </summary>
    Public Function compareFileDate(ByVal dtLocalFile As Date, ByVal dtRemoteFile As Date) As Integer
        If Me.m_bTimeBiasDetected = False Then Return Nothing
        Dim iMin As Integer
        Dim dtLocalTruncated As Date
        Dim dtLocalRemoteCmp As Date
        dtLocalTruncated = New Date(dtLocalFile.Year, dtLocalFile.Month, dtLocalFile.Day, dtLocalFile.Hour, dtLocalFile.Minute, 0, 0)
        dtLocalRemoteCmp = dtLocalTruncated
        ' Shifts the truncated local time into server time so both sides are compared on the
        ' server's clock.
        dtLocalRemoteCmp = DateAdd(DateInterval.Minute, Me.m_iDiffMin, dtLocalRemoteCmp)
        iMin = CInt(DateDiff(DateInterval.Minute, dtLocalRemoteCmp, dtRemoteFile))
        ' Differences strictly inside the tolerance count as equal; a difference equal to it is
        ' reported. Example: offset 120, tolerance 2, local 10:15:30 becomes 12:15. Remote 12:16
        ' gives 1 and returns 0; remote 12:20 gives 5 and returns 1.
        If iMin < 0 Then
            If iMin > -1 * IGNORE_TIME_BIAS Then Return Nothing
        ElseIf iMin > 0 Then
            If iMin < IGNORE_TIME_BIAS Then Return Nothing
        End If

        If iMin < 0 Then
            Return -1
        ElseIf iMin > 0 Then
            Return 1
        ElseIf iMin = 0 Then
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Makes the same comparison as compareFileDate, but parses the remote date and time from
    ''' listing text. With bNeglectTimeBias set it runs even when no bias was detected, still adding
    ''' the current m_iDiffMin.
    ''' </summary>
    Public Function compareFileDateWithString(ByVal dtLocalFile As Date, ByVal szRemoteDate As String, ByVal szRemoteTime As String, Optional ByVal bNeglectTimeBias As Boolean = False) As Integer
        Dim iMin As Integer
        Dim dtLocalTruncated As Date
        Dim dtLocalRemoteCmp As Date
        Dim dtRemote As Date
        dtLocalTruncated = New Date(dtLocalFile.Year, dtLocalFile.Month, dtLocalFile.Day, dtLocalFile.Hour, dtLocalFile.Minute, 0, 0)
        dtLocalRemoteCmp = dtLocalTruncated
        If bNeglectTimeBias = False Then
            If Me.m_bTimeBiasDetected = False Then Return Nothing
        End If
        dtLocalRemoteCmp = DateAdd(DateInterval.Minute, Me.m_iDiffMin, dtLocalRemoteCmp)
        dtRemote = getFormatedDate(szRemoteDate, szRemoteTime)
        iMin = CInt(DateDiff(DateInterval.Minute, dtLocalRemoteCmp, dtRemote))
        If iMin < 0 Then
            If iMin > -1 * IGNORE_TIME_BIAS Then Return Nothing
        ElseIf iMin > 0 Then
            If iMin < IGNORE_TIME_BIAS Then Return Nothing
        End If

        If iMin < 0 Then
            Return -1
        ElseIf iMin > 0 Then
            Return 1
        ElseIf iMin = 0 Then
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Expects the date as day, month abbreviation and year separated by single spaces, and the
    ''' time as hours:minutes; extra spaces shift the parts. Val reads the leading digits of each
    ''' part, and seconds are always 0. Example: "14:07" gives hour 14, minute 7.
    ''' </summary>
    Public Function getFormatedDate(ByVal szRemoteDate As String, ByVal szRemoteTime As String) As Date
        Dim szaDateComponents() As String = New String(2) {}
        szaDateComponents = szRemoteDate.Split(New Char() {" "c})
        Dim iDay As Integer = CInt(Val(szaDateComponents(0)))
        Dim iMonth As Integer = getRemoteMonth(szaDateComponents(1))
        Dim iYear As Integer = CInt(Val(szaDateComponents(2)))

        Dim szaTimeComponents() As String = New String(1) {}
        szaTimeComponents = szRemoteTime.Split(New Char() {":"c})
        Dim iHour As Integer = CInt(Val(szaTimeComponents(0)))
        Dim iMinutes As Integer = CInt(Val(szaTimeComponents(1)))

        Dim dtRemote As Date = New Date(iYear, iMonth, iDay, iHour, iMinutes, 0)
        Return dtRemote
    End Function

    ''' <summary>
    ''' Maps a three-letter English month abbreviation, in any case, to 1 through 12; anything else
    ''' gives -1.
    ''' </summary>
    Private Function getRemoteMonth(ByVal szMonth As String) As Integer
        Select Case szMonth.ToLower '12  6 2003
            Case "jan"
                Return 1
            Case "feb"
                Return 2
            Case "mar"
                Return 3
            Case "apr"
                Return 4
            Case "may"
                Return 5
            Case "jun"
                Return 6
            Case "jul"
                Return 7
            Case "aug"
                Return 8
            Case "sep"
                Return 9
            Case "oct"
                Return 10
            Case "nov"
                Return 11
            Case "dec"
                Return 12
            Case Else
                Return -1
        End Select
    End Function

#End Region

#End Region


End Class
End Namespace
