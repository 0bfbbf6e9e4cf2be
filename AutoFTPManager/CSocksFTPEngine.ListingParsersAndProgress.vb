' Turns raw FTP LIST text into cFTPDirList entries for Unix, VMS Multinet, Windows and Netware
' servers, probes server features with HELP, and checks whether a socket is still connected. It
' also reports transfer progress to the main form, opens the data connection and sends LIST, and
' includes small filename and file-attribute helpers. The operation methods share the engine's
' state. Help and CheckForDataConnection both stop tmrKeepAlive, zero iKeepAliveSecs, clear
' bIsLastOpComplete and set sLastop before sending a command. The progress reporters pick their
' message from the sLastop value those operations leave behind. Every parsed entry gets the
' current sParDir as its parent directory.
Imports System
Imports System.Net
Imports System.Diagnostics
Imports System.Threading
Imports System.IO
Imports System.Net.Sockets
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine

#Region "Get Listing Functions"
    ''' <summary>
    ''' Parses Unix-style "ls -l" lines by counting non-empty space-separated tokens. A full line
    ''' with a group column goes permissions, links, owner, group, size, month, day, time-or-year,
    ''' name. For example, "drwxr-xr-x  2 joe staff 4096 Mar 5 12:30 my dir" gives permissions
    ''' "drwxr-xr-x", size 4096, time "12:30", name "my dir" and a directory flag. Lines with fewer
    ''' than nine fields are parsed again by the second pass, which assumes the group column is
    ''' missing.
    ''' </summary>
    Private Function GetUnixListing(ByVal sData As String) As cFTPDirList
        Dim bDir() As Boolean
        Dim dlDirList As cFTPDirList
        Dim dliDirItem As New cFTPDirItem
        dlDirList = New cFTPDirList
        Dim sPermissions() As String
        Dim sParts() As String
        Dim sDate() As String
        Dim iField, i As Integer
        Dim sName() As String
        Dim I_Counter As Integer
        Dim bIsFile As Boolean
        Dim sListLines() As String = Split(sData, vbCr)
        'These variables hold the listing based on type form of server

        Dim sOwner() As String
        Dim sDateTime() As String 'Time of day, if the listing shows one
        Dim sDat() As String 'Date of month
        Dim sMonth() As String 'Month name
        Dim sHrsMin() As String 'Hrs or Yr
        Dim sSize() As String 'Size in bytes
        ' This second split replaces the one on vbCr, so lines are cut at LF only. With CRLF input
        ' each line keeps a trailing CR, which is stripped from the name when the item is added.
        sListLines = Split(sData, vbLf)
        ' Every per-line array gets one slot per listing line, so index i is shared by all of them
        ' for the same entry.
        ReDim sPermissions(UBound(sListLines))
        ReDim bDir(UBound(sListLines))
        ReDim sName(UBound(sListLines))

        ReDim sOwner(UBound(sListLines))
        ReDim sDateTime(UBound(sListLines))
        ReDim sDate(UBound(sListLines))

        ReDim sDat(UBound(sListLines))
        ReDim sMonth(UBound(sListLines))
        ReDim sHrsMin(UBound(sListLines))
        ReDim sSize(UBound(sListLines))

        For i = LBound(sListLines) To UBound(sListLines)
            iField = 0
            ' Splitting on a single space turns each run of spaces into empty tokens, so empty
            ' tokens are skipped and only non-empty ones advance iField.
            sParts = Split(sListLines(i), " ")
            bIsFile = False
            For I_Counter = 0 To UBound(sParts)
                If StrComp(sParts(I_Counter), vbNullString) <> 0 Then
                    iField = iField + 1
                    If iField = 1 Then
                        sPermissions(i) = sParts(I_Counter)
                        If StrComp(VB.Left(sPermissions(i), 1), vbLf) = 0 Then sPermissions(i) = VB.Right(sPermissions(i), Len(sPermissions(i)) - 1)
                        ' Any "d" anywhere in the first token marks the entry as a directory, not
                        ' only a leading "d".
                        If sPermissions(i).IndexOf("d") > -1 Then
                            bDir(i) = True
                        Else : bDir(i) = False
                        End If
                    End If
                    If iField = 2 Then
                    End If
                    If iField = 3 Then
                        sOwner(i) = sParts(I_Counter)
                    End If
                    If iField = 4 Then

                    End If

                    If iField = 5 Then 'Total Size in bytes
                        sSize(i) = sParts(I_Counter)
                    End If

                    If iField = 6 Then ' month
                        sMonth(i) = sParts(I_Counter)
                    End If

                    If iField = 7 Then 'day
                        sDat(i) = sParts(I_Counter)
                    End If

                    If iField = 8 Then 'Hrs or Yr
                        sHrsMin(i) = sParts(I_Counter)
                    End If

                    ' This runs after every non-empty token, so sDate is rebuilt repeatedly and
                    ' the value left after the last token wins. When IsTime accepts field 8, the
                    ' listing showed a time rather than a year, and getRemoteYear supplies the
                    ' year. Otherwise field 8 is used as the year.
                    If IsTime(sHrsMin(i)) Then
                        sDateTime(i) = sHrsMin(i)
                        sDate(i) = sMonth(i) & " " & sDat(i) & " " & getRemoteYear(sMonth(i), Val(sDat(i)))
                    Else
                        sDateTime(i) = ""
                        sDate(i) = sMonth(i) & " " & sDat(i) & " " & sHrsMin(i)
                    End If

                    ' From the ninth token on, every remaining part, empty ones included, is
                    ' appended with a space before it. This keeps inner runs of spaces in the
                    ' name, and Trim later removes the leading space. Pushing I_Counter past
                    ' UBound also ends the outer For loop.
                    If iField = 9 Then
                        bIsFile = True
                        Do While I_Counter <= UBound(sParts)
                            sName(i) = sName(i) & " " & sParts(I_Counter)
                            I_Counter = I_Counter + 1
                        Loop

                    End If
                End If
            Next

            ' No ninth field means the line had no group column, so every field after the owner
            ' shifts down by one. The line is tokenised again from scratch, overwriting the first
            ' pass's values.
            If Not bIsFile Then
                iField = 0
                For I_Counter = 0 To UBound(sParts)
                    If StrComp(sParts(I_Counter), vbNullString) <> 0 Then
                        iField = iField + 1
                        If iField = 1 Then
                            sPermissions(i) = sParts(I_Counter)
                            If StrComp(VB.Left(sPermissions(i), 1), vbLf) = 0 Then sPermissions(i) = VB.Right(sPermissions(i), Len(sPermissions(i)) - 1)
                            If sPermissions(i).IndexOf("d") > -1 Then
                                bDir(i) = True
                            Else : bDir(i) = False
                            End If
                        End If
                        If iField = 2 Then
                        End If
                        If iField = 3 Then
                            sOwner(i) = sParts(I_Counter)
                        End If
                        If iField = 4 Then 'Total Size in bytes
                            sSize(i) = sParts(I_Counter)
                        End If

                        If iField = 5 Then ' month
                            sMonth(i) = sParts(I_Counter)
                        End If

                        If iField = 6 Then 'day
                            sDat(i) = sParts(I_Counter)
                        End If

                        If iField = 7 Then 'Hrs or Yr
                            sHrsMin(i) = sParts(I_Counter)
                        End If

                        If IsTime(sHrsMin(i)) Then
                            sDateTime(i) = sHrsMin(i)
                            sDate(i) = sMonth(i) & " " & sDat(i) & " " & getRemoteYear(sMonth(i), Val(sDat(i)))
                        Else
                            sDateTime(i) = ""
                            sDate(i) = sMonth(i) & " " & sDat(i) & " " & sHrsMin(i)
                        End If
                        If iField = 8 Then

                            Do While I_Counter <= UBound(sParts)
                                sName(i) = sName(i) & " " & sParts(I_Counter)
                                I_Counter = I_Counter + 1
                            Loop
                        End If
                    End If
                Next
            End If
            ' Every line is passed to Add, including a blank one after a final line feed. Val
            ' turns a missing or non-numeric size into 0.
            dliDirItem = dlDirList.Add(FTPSystemType.UNIX, sPermissions(i), sDate(i), sDateTime(i), Val(sSize(i)), Trim(sName(i)).Replace(vbCr, ""), sParDir, bDir(i))
        Next i

        Return dlDirList
    End Function
    ''' <summary>
    ''' Parses DOS/IIS-style lines of the form date, time, "&lt;DIR&gt;" or size, then name. For
    ''' example, "03-05-21  12:30PM  &lt;DIR&gt;  Old Files" becomes date "03-05-21", time "12:30
    ''' PM", size 0, directory, name "Old Files". sPermissions is never filled here, so Add receives
    ''' no permissions for these entries.
    ''' </summary>
    Private Function GetWindowsListing(ByVal sData As String) As cFTPDirList
        Dim bDir() As Boolean
        Dim dlDirList As cFTPDirList
        Dim dliDirItem As New cFTPDirItem
        dlDirList = New cFTPDirList
        Dim sPermissions() As String
        Dim sParts() As String
        Dim sDate() As String
        Dim iField, i As Integer
        Dim sName() As String
        Dim I_Counter As Integer
        Dim sListLines() As String = Split(sData, vbCr)
        'These variables hold the listing based on type form of server

        Dim sSize() As String
        Dim sDateTime() As String
        Dim sDat() As String 'Date of month
        Dim sMonth() As String 'Month name
        Dim sHrsMin() As String 'Hrs or Yr
        Dim sTime() As String 'Only Time
        sListLines = Split(sData, vbLf)
        ReDim sPermissions(UBound(sListLines))
        ReDim bDir(UBound(sListLines))
        ReDim sName(UBound(sListLines))

        ReDim sSize(UBound(sListLines))
        ReDim sDateTime(UBound(sListLines))
        ReDim sDate(UBound(sListLines))

        ReDim sDat(UBound(sListLines))
        ReDim sMonth(UBound(sListLines))
        ReDim sHrsMin(UBound(sListLines))
        ReDim sTime(UBound(sListLines))

        For i = LBound(sListLines) To UBound(sListLines)
            iField = 0
            sParts = Split(sListLines(i), " ")
            For I_Counter = 0 To UBound(sParts)
                If StrComp(sParts(I_Counter), vbNullString) <> 0 Then
                    iField = iField + 1
                    If iField = 1 Then 'Date
                        sDate(i) = sParts(I_Counter)
                        If StrComp(VB.Left(sPermissions(i), 1), vbLf) = 0 Then sDate(i) = VB.Right(sDate(i), Len(sDate(i)) - 1)
                    End If

                    If iField = 2 Then 'Time

                        sTime(i) = sParts(I_Counter)
                        ' Inserts a space before the last two characters, turning "12:30PM" into
                        ' "12:30 PM". The token must be at least two characters long, or Substring
                        ' throws.
                        sTime(i) = sTime(i).Substring(0, sTime(i).Length - 2) & " " & sTime(i).Substring(sTime(i).Length - 2)
                    End If
                    If iField = 3 Then
                        ' The comparison is exact and case-sensitive, and a directory's size is
                        ' recorded as "0".
                        If StrComp(sParts(I_Counter), "<DIR>") = 0 Then
                            bDir(i) = True
                            sSize(i) = "0"
                        Else
                            bDir(i) = False
                            sSize(i) = sParts(I_Counter)
                        End If
                    End If
                    ' The name runs from the fourth token to the end of the line, with original
                    ' spacing rebuilt as in the Unix parser.
                    If iField = 4 Then 'Filename
                        Do While I_Counter <= UBound(sParts)
                            sName(i) = sName(i) & " " & sParts(I_Counter)
                            I_Counter = I_Counter + 1
                        Loop

                    End If

                End If
            Next

            dliDirItem = dlDirList.Add(FTPSystemType.Windows, sPermissions(i), sDate(i), sTime(i), Val(sSize(i)), Trim(sName(i)).Replace(vbCr, ""), sParDir, bDir(i))
        Next i

        Return dlDirList
    End Function
    ''' <summary>
    ''' Parses Netware lines: type ("d" or "-"), bracketed rights, owner, size, month, day,
    ''' time-or-year, name. For example, "d [RWCEAFMS] admin 512 Mar 05 12:30 PUBLIC" gives a
    ''' directory named PUBLIC with rights "[RWCEAFMS]". sUsrName is filled but not passed to Add.
    ''' </summary>
    Private Function GetNetwareListing(ByVal sData As String) As cFTPDirList

        Dim bDir() As Boolean
        Dim dlDirList As cFTPDirList
        Dim dliDirItem As New cFTPDirItem
        dlDirList = New cFTPDirList
        Dim sPermissions() As String
        Dim sParts() As String
        Dim sDate() As String
        Dim iField, i As Integer
        Dim sName() As String
        Dim I_Counter As Integer

        'These variables hold the listing based on type form of server

        Dim sSize() As String
        Dim sDateTime() As String 'Time of day, if the listing shows one
        Dim sDat() As String 'Date of month
        Dim sMonth() As String 'Month name
        Dim sHrsMin() As String 'Hrs or Yr
        Dim sTime(), sListLines() As String
        sListLines = Split(sData, vbCr)
        sListLines = Split(sData, vbLf)
        ReDim sPermissions(UBound(sListLines))
        ReDim bDir(UBound(sListLines))
        ReDim sName(UBound(sListLines))

        ReDim sSize(UBound(sListLines))
        ReDim sDateTime(UBound(sListLines))
        ReDim sDate(UBound(sListLines))

        ReDim sDat(UBound(sListLines))
        ReDim sMonth(UBound(sListLines))
        ReDim sHrsMin(UBound(sListLines))
        ReDim sTime(UBound(sListLines))
        Dim sUsrName() As String
        ReDim sUsrName(UBound(sListLines))
        For i = LBound(sListLines) To UBound(sListLines)
            iField = 0
            sParts = Split(sListLines(i), " ")
            Debug.WriteLine(sListLines(i))
            For I_Counter = 0 To UBound(sParts)
                If StrComp(sParts(I_Counter), vbNullString) <> 0 Then
                    iField = iField + 1
                    If iField = 1 Then
                        ' Only a first token that is exactly "d" marks a directory, unlike the
                        ' Unix parser's search for any "d".
                        If StrComp(sParts(I_Counter), "d") = 0 Then
                            bDir(i) = True
                        Else
                            bDir(i) = False
                        End If
                    End If
                    If iField = 2 Then 'Permissions
                        sPermissions(i) = sParts(I_Counter)
                    End If
                    If iField = 3 Then 'User Name 
                        sUsrName(i) = sParts(I_Counter)

                    End If
                    If iField = 4 Then 'Total Size in bytes
                        sSize(i) = sParts(I_Counter)
                    End If
                    If iField = 5 Then ' month
                        sMonth(i) = sParts(I_Counter)
                    End If
                    If iField = 6 Then ' Day
                        sDat(i) = sParts(I_Counter)
                    End If
                    If iField = 7 Then 'Hrs or Yr
                        sHrsMin(i) = sParts(I_Counter)
                    End If
                    ' When a time is shown, the current year is always used here; getRemoteYear is
                    ' not applied, so a future month is not moved back a year.
                    If IsTime(sHrsMin(i)) Then
                        sDateTime(i) = sHrsMin(i)
                        sDate(i) = sMonth(i) & " " & sDat(i) & " " & Year(Today)
                    Else
                        sDateTime(i) = ""
                        sDate(i) = sMonth(i) & " " & sDat(i) & " " & sHrsMin(i)
                    End If
                    If iField = 8 Then 'Filename
                        Do While I_Counter <= UBound(sParts)
                            sName(i) = sName(i) & " " & sParts(I_Counter)
                            I_Counter = I_Counter + 1
                        Loop
                        sName(i) = sName(i).Trim
                        ' A name given as a full path keeps only its last segment, so
                        ' "/SYS/PUBLIC/report.txt" becomes "report.txt".
                        If sName(i).StartsWith("/") Then
                            sName(i) = sName(i).Substring(sName(i).LastIndexOf("/") + 1)
                        End If
                    End If
                End If
            Next
            dliDirItem = dlDirList.Add(FTPSystemType.Netware, sPermissions(i), sDate(i), sDateTime(i), Val(sSize(i)), Trim(sName(i)).Replace(vbCr, ""), sParDir, bDir(i))
        Next i

        Return dlDirList
    End Function

    ''' <summary>
    ''' VMS Multinet listings are handed straight to the Unix parser, so they must follow the same
    ''' field layout.
    ''' </summary>
    Private Function GetVMSMultinetListing(ByVal sData As String) As cFTPDirList


        Return GetUnixListing(sData)
    End Function

    ''' <summary>
    ''' Sends HELP and records from the reply whether REST (resume) and MDTM (remote modification
    ''' time) appear. Any exception, including the FtpException thrown below, is caught and only
    ''' logged, so callers never see a HELP failure. On failure both support flags keep their
    ''' earlier values.
    ''' </summary>
    Private Sub Help()
        Try

            Dim replyHelp As String
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Help"

            replyHelp = SendCommand("HELP", True)

            If Not IsFTPError(replyHelp) Then
                m_bIsResumeSupported = IsResumeSupported(replyHelp)
                m_bIsRemoteModificationTimeSupported = IsRemoteModificationTimeSupported(replyHelp)
            Else
                ResetVariables()
                ' The error code is the base value plus the numeric reply code that Val reads from
                ' the start of the reply text.
                Throw (New FtpException(CType(&H80040458 + Val(replyHelp), FTPErrors), replyHelp))
            End If

            ResetVariables()

        Catch ex As Exception
            Debug.WriteLine("Ignoring the error occcured in Help of FTP")
        End Try
    End Sub
    ''' <summary>
    ''' Case-insensitive substring test. Any occurrence of "REST" in the reply counts, including
    ''' inside a longer word.
    ''' </summary>
    Private Function IsResumeSupported(ByVal sHelpReply As String) As Boolean
        If sHelpReply.ToUpper.IndexOf("REST") > -1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same substring test as IsResumeSupported, looking for "MDTM" instead.
    ''' </summary>
    Private Function IsRemoteModificationTimeSupported(ByVal sHelpReply As String) As Boolean
        If sHelpReply.ToUpper.IndexOf("MDTM") > -1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Clears any trapped reply, then checks the socket. Connected alone only reflects the last
    ''' operation, so the socket is also polled with a one-microsecond timeout.
    ''' </summary>
    Private Function IsSocketConnected(ByVal target As Socket) As Boolean
        ClearTrappedReply()
        If target.Connected = False Then Return False

        Dim bPollSuccess As Boolean

        ' Poll the socket to see if it is readable.
        bPollSuccess = target.Poll(1, SelectMode.SelectRead)

        ' Poll reports readable both when data is waiting and when the peer has closed. Readable
        ' with zero bytes available therefore means the connection was closed; not readable, or
        ' readable with data, counts as connected.
        If bPollSuccess And target.Available = 0 Then
            Return False ' Readable without data means the connection was closed
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' Strips the nine characters Windows forbids in file names, so "a:b?.txt" becomes "ab.txt".
    ''' Other characters, control characters included, pass through unchanged.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal strInput As String) As String
        strInput = strInput.Replace("\", "")
        strInput = strInput.Replace("/", "")
        strInput = strInput.Replace("*", "")
        strInput = strInput.Replace("?", "")
        strInput = strInput.Replace("<", "")
        strInput = strInput.Replace(">", "")
        strInput = strInput.Replace("""", "")
        strInput = strInput.Replace(":", "")
        strInput = strInput.Replace("|", "")
        Return strInput
    End Function
    ''' <summary>
    ''' Unix listings show a time instead of a year for recent files, so the year is inferred. The
    ''' month and day are placed in the current year, and if that date is after today the previous
    ''' year is returned. For example, a "Nov 20" entry seen in March is later than today this year,
    ''' so last year is returned.
    ''' </summary>
    Private Function getRemoteYear(ByVal szMonth As String, ByVal iDay As Integer) As Integer
        Try
            Dim iMonNum As Integer
            iMonNum = getRemoteMonth(szMonth)
            ' An unrecognised month name skips this block and reaches the end with no Return, so
            ' the function yields Integer's default of 0.
            If iMonNum <> -1 Then
                Dim dt As DateTime
                Dim dtNow As DateTime
                Dim iDiff As Integer
                Dim iYear As Integer
                iYear = Year(Today)
                dt = New DateTime(iYear, iMonNum, iDay)
                dtNow = New DateTime(Year(Today), Month(Today), Date.Today.Date.Day)
                ' DateDiff counts days from dt to today, so a negative result means dt lies in the
                ' future.
                iDiff = DateDiff(DateInterval.Day, dt, dtNow)
                If iDiff < 0 Then
                    Return Year(Today) - 1
                Else
                    Return Year(Today)
                End If
            End If
        Catch ex As ThreadAbortException
            Throw ex
        Catch ex As Exception
            ' Any other failure, such as a day that the month does not have making the DateTime
            ' constructor throw, falls back to the current year.
            Return Year(Today)
        End Try
    End Function

    ''' <summary>
    ''' Maps three-letter English month abbreviations, in any case, to 1 through 12; anything else,
    ''' including a full month name, returns -1.
    ''' </summary>
    Private Function getRemoteMonth(ByVal szMonth As String) As Integer
        Select Case szMonth.ToLower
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

    ''' <summary>
    ''' Reports progress through gfrm_main.mBytesArrived, choosing the message from sLastop:
    ''' "Download", "Rdownload", "Upload" or "Rupload". For uploads, the "Finished" wording is used
    ''' once lTotByte has reached lGlobalFileSize. Any other sLastop reports nothing. Overflow
    ''' errors are dropped silently, and other errors are only logged.
    ''' </summary>
    Private Function RaiseSpeedEventInitially(ByVal iProgressBytes As Integer, ByVal bIsDownLoad As Boolean)
        If bIsDownLoad Then
            Try
                If Not gfrm_main Is Nothing Then
                    If sLastop = "Download" Then
                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Downloading file : " + sGlobalFileName)
                    ElseIf sLastop = "Rdownload" Then
                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Resumed downloading file : " + sGlobalFileName)
                    End If
                End If
            Catch ex As System.OverflowException

            Catch ex As Exception
                Debug.WriteLine("Error in mBytesArrived : " + ex.Message + " StackTrace : " + ex.StackTrace)
            End Try
        Else
            Try
                If sLastop = "Upload" Then
                    ' Reaching or passing the file size selects the "Finished" message instead of
                    ' the in-progress one.
                    If lTotByte < lGlobalFileSize Then
                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Uploading file : " + sGlobalFileName)
                    Else
                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Finished uploading file : " + sGlobalFileName)
                    End If

                ElseIf sLastop = "Rupload" Then
                    If lTotByte < lGlobalFileSize Then

                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Resumed uploading file : " + sGlobalFileName)
                    Else
                        gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Finished resumed uploading of file : " + sGlobalFileName)
                    End If

                End If
            Catch ex As System.OverflowException

            Catch ex As Exception
                Debug.WriteLine("Error in mBytesArrived : " + ex.Message + " StackTrace : " + ex.StackTrace)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Mirrors RaiseSpeedEventInitially with the same message selection, but reports through
    ''' AddBytesToTotalBytes instead of mBytesArrived.
    ''' </summary>
    Private Function UpdateProgressBar(ByVal iProgressBytes As Integer, ByVal bIsDownLoad As Boolean)

        If bIsDownLoad Then
            Try
                If Not gfrm_main Is Nothing Then
                    If sLastop = "Download" Then
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Downloading file : " + sGlobalFileName)
                    ElseIf sLastop = "Rdownload" Then
                        ' A resumed download is reported with the same "Downloading file" text as
                        ' a plain download here.
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Downloading file : " + sGlobalFileName)
                    End If
                End If
            Catch ex As System.OverflowException

            Catch ex As Exception
                Debug.WriteLine("Error in mBytesArrived : " + ex.Message + " StackTrace : " + ex.StackTrace)
            End Try
        Else
            Try
                If sLastop = "Upload" Then
                    If lTotByte < lGlobalFileSize Then
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Uploading file : " + sGlobalFileName)
                    Else
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Finished uploading file : " + sGlobalFileName)
                    End If

                ElseIf sLastop = "Rupload" Then
                    If lTotByte < lGlobalFileSize Then
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Resumed uploading file : " + sGlobalFileName)
                    Else
                        gfrm_main.AddBytesToTotalBytes(m_sProfileName, iProgressBytes, lSpeed.ToString() + " KBps", "Finished resumed uploading of file : " + sGlobalFileName)
                    End If

                End If
            Catch ex As System.OverflowException

            Catch ex As Exception
                Debug.WriteLine("Error in mBytesArrived : " + ex.Message + " StackTrace : " + ex.StackTrace)
            End Try
        End If

    End Function
    ''' <summary>
    ''' Opens a data connection in passive or active mode, then sends "LIST -aL". It returns True
    ''' once LIST is accepted; the listing text itself is not read here. A previous operation must
    ''' have completed first. Every failure resets the engine's variables before it is rethrown or
    ''' converted.
    ''' </summary>
    Public Function CheckForDataConnection(ByVal m_bActivetransfer As Boolean) As Boolean
        Dim reply_list, reply2, sIP As String
        Dim port As Integer
        Dim sFiles As cFTPDirList 'Holds files and dirs fetched from server
        sFiles = New cFTPDirList
        Try
            InitializeBeforeStart()

            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            m_bActive = m_bActivetransfer
            ' A transfer still in progress blocks this call. The flag is then cleared so other
            ' operations are refused until this one completes.
            If bIsLastOpComplete = False Then
                ResetVariables()
                Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            End If

            bIsLastOpComplete = False
            bSock5Complete = False
            sLastop = "List"
            sListing = ""
            sFiles = Nothing
            sFiles = New cFTPDirList

            bIsSockClosed = False
            If m_bActive = False Then
                reply2 = SendCommand("PASV", True)
            Else
                sIP = GetIPAddress(Dns.GetHostName)
                port = GetFreePort()
                RaiseEvent eCtrlMsgArrival("Port number : " + Str(port) + vbCrLf)
                'I Need to calcuate the High byte and low byte

                If CBool(port / 256 >= 1) And CBool((port Mod 256) <> 0) Then
                    ' Splits the port into the two bytes needed for the PORT command. Int
                    ' truncates, whereas CInt would round. For port 50050, 50050/256 is 195.51, so
                    ' Int gives 195 and CInt would give 196; the lower byte is 50050 mod 256 =
                    ' 130, and 195*256+130 gives back 50050.
                    iPortUpper = CInt(Int(port / 256))
                Else
                    iPortUpper = CInt(port / 256)
                End If

                'The lower byte is always port mod 256
                iPortLower = port Mod 256
                ' The reply to PORT, like the reply to PASV above, is not checked before the data
                ' socket is set up.
                reply2 = SendCommand(GetPortString(sIP), True)
            End If
            ' The data socket must be prepared before LIST is sent, so it is ready when the server
            ' begins sending the listing.
            InitDataSocket(sGlobalControl)
            Debug.WriteLine("Listing of " + m_sCurrentDirectory)
            ' The operation is marked complete before the throw so that a later command is not
            ' refused as "during transfer".
            reply_list = SendCommand("LIST -aL", True)
            If IsFTPError(reply_list) Then
                bIsLastOpComplete = True
                Throw New FtpException(CType(FTPErrors.SOCK_E_GENERIC + Val(reply_list), FTPErrors), sFTPError)
            End If
        Catch ex As Exception
            ResetVariables()
            ' Type checks use Equals, so they are exact matches and a subclass of FtpException or
            ' SocketException falls through to the generic branch. The socket buffer-space error
            ' is identified by its exact message text and reported as a slow static connection.
            If ex.GetType.Equals(GetType(FtpException)) Or ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(FTPErrors.E_STATIC_CONNECTION_SLOW, ex.Message)
                Else
                    Throw ex
                End If
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType.Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                ' Unrecognised exceptions are rethrown as a plain Exception carrying only the
                ' message, so the original type and inner exception are lost.
                Throw New Exception(ex.Message)
            End If
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Clears the Hidden attribute and then the ReadOnly attribute of a local file. Attributes are
    ''' re-read before each change, so the second change keeps the first one. Any failure, such as a
    ''' missing file, is swallowed and nothing is reported.
    ''' </summary>
    Private Function ResetHRAttribute(ByVal szFileName As String)
        Try
            If CInt(File.GetAttributes(szFileName) And FileAttributes.Hidden) = FileAttributes.Hidden Then
                File.SetAttributes(szFileName, (File.GetAttributes(szFileName)) And (Not FileAttributes.Hidden))
            End If
            If CInt(File.GetAttributes(szFileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                File.SetAttributes(szFileName, (File.GetAttributes(szFileName)) And (Not FileAttributes.ReadOnly))
            End If
        Catch ex As Exception

        End Try
    End Function

End Class
End Namespace
