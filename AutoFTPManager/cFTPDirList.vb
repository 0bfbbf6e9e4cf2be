' Builds and holds a 1-based list of parsed FTP directory entries. Add takes the pieces of one
' listing line plus the server type. It detects symbolic links from the mode string, splits link
' names into name and target, and reduces the attribute text to "directory" or "file" for non-UNIX
' servers. It turns the date and time text into a Date through GetDate, and GetDateString and
' GetTimeString rebuild the display strings from that Date. Entries with an empty file name are
' dropped, and Item, Count and Clear read and reset the same private Collection.
Imports AutoFTPManager.CSocksFTPEngine

Namespace AutoFTPManager
Public Class cFTPDirList
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' VB Collection of cFTPDirItem objects in insertion order, addressed by 1-based position.
    ''' </summary>
    Private mCol As Collection
    Sub New()
        mCol = New Collection
    End Sub
    ''' <summary>
    ''' Builds one entry and appends it unless sFileName is empty. Every path ends without a Return
    ''' of the item, so the result is Nothing. Callers reach new entries through Item and Count.
    ''' </summary>
    Public Function Add(ByVal iFTPServerType As FTPSystemType, ByVal sAttrib As String, _
        ByVal szModificationDate As String, ByVal szModificationTime As String, _
        ByVal lFileSize As Long, ByVal sFileName As String, _
        ByVal sParDir As String, _
        ByVal bIsDir As Boolean) As cFTPDirItem
        Dim oItem As New cFTPDirItem
        Dim sLinkParts() As String
        Dim sModeString As String


        ' Only the text after the first line feed is kept as the mode string. With no line feed
        ' InStr gives 0 and the whole string is kept: "lrwxrwxrwx" stays as is, while "x" & vbLf &
        ' "drwx" gives "drwx".
        sModeString = Right(sAttrib, Len(sAttrib) - InStr(1, sAttrib, vbLf))

        If sFileName = "" Then Return Nothing


        With oItem
            If bIsDir Then
                .m_bDirectory = True
            Else
                .m_bDirectory = False
            End If

            ' A leading "l" in the mode string marks a symbolic link, and this flag decides below
            ' whether the name is split into name and target.
            If Left(sModeString, 1) = "l" Then
                .m_bIsLink = True
            Else
                .m_bIsLink = False
            End If

            .m_lSize = lFileSize

            ' UNIX listings keep the full attribute text as given. Every other server type stores
            ' only "directory" or "file", taken from bIsDir.
            Select Case iFTPServerType
                Case FTPSystemType.UNIX
                    .m_sAttrib = sAttrib
                Case Else
                    If .m_bDirectory Then
                        .m_sAttrib = "directory"
                    Else
                        .m_sAttrib = "file"
                    End If
            End Select

            ' m_sDate and m_sTime are both derived from m_dtDate, so they always agree with it,
            ' including the fallback to the current time when parsing fails.
            .m_dtDate = GetDate(iFTPServerType, szModificationDate, szModificationTime)
            .m_sDate = GetDateString(.m_dtDate)
            .m_sTime = GetTimeString(.m_dtDate)

            ' A link name reads "name -> target": the part before the first "->" is the name and
            ' the part after, with ">" removed, is the target. "my-docs -> /var/my-docs" gives
            ' "my-docs" and "/var/my-docs".
            If .m_bIsLink = True Then
                ' Limit 2 splits only at the first "->", so any further arrows stay inside the
                ' target text.
                sLinkParts = sFileName.Split(New String() {"->"}, 2, StringSplitOptions.None)
                .m_sLinkString = Trim(sLinkParts(1)).Replace(">", "").Trim
                ' A target without a leading slash is rebuilt with any "//" collapsed to "/".
                ' Targets starting with "/" keep the text from the first cleanup.
                If .m_sLinkString.StartsWith("/") = False Then
                    .m_sLinkString = Trim(sLinkParts(1)).Replace(">", "").Trim().Replace("//", "/")
                End If
                .m_sFileName = Trim(sLinkParts(0)).Replace(">", "").Trim
            Else
                .m_sFileName = sFileName
            End If

            .m_sParentDir = sParDir
        End With
        
        If sFileName = "" Then Exit Function

        ' Added without a key, so several entries may share the same file name.
        mCol.Add(oItem)
    End Function
    ''' <summary>
    ''' Removes from the last position down to 1. A Collection renumbers later items after each
    ''' Remove, so counting upward would skip items and run past the end.
    ''' </summary>
    Public Function Clear()
        If mCol.Count > 0 Then
            For I = mCol.Count To 1 Step -1
                mCol.Remove(I)
            Next
        End If
    End Function

    ''' <summary>
    ''' 1-based position lookup. For 0 or below no lookup happens and the result is Nothing.
    ''' </summary>
    Public Function Item(ByRef Index) As cFTPDirItem
        If Index > 0 Then
            Return mCol.Item(Index)
        End If
    End Function
    Public Function Count() As Integer
        Return mCol.Count
    End Function
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

    End Function
    ''' <summary>
    ''' Converts listing date and time text to a Date according to the server's format. Any
    ''' exception returns the current time instead. This covers an unknown month name, a missing
    ''' part, and a server type with no case here, where all parts stay 0 and the Date constructor
    ''' rejects them.
    ''' </summary>
    Private Function GetDate(ByVal iFTPServerType As FTPSystemType, _
        ByVal sDate As String, _
        ByVal sTime As String) As Date

        Dim aDate() As String
        Dim aTime() As String

        Dim iDay As Int16
        Dim iHour As Int16
        Dim iMinute As Int16
        Dim iMonth As Int16
        Dim iYear As Integer

        Dim sMonth As String
        Dim dtDate As Date


        Try
            Select Case iFTPServerType
                Case FTPSystemType.UNIX
                    ' UNIX text is month name, day and year separated by single spaces, so "Mar
                    ' 05" followed by a year gives month 3, day 5.
                    aDate = sDate.Split(" ".ToCharArray)
                    sMonth = aDate(0)
                    ' A name not in this list leaves iMonth at 0, which the Date constructor
                    ' rejects, so the entry falls back to the current time.
                    Select Case sMonth
                        Case "Jan"
                            iMonth = 1
                        Case "Feb"
                            iMonth = 2
                        Case "Mar"
                            iMonth = 3
                        Case "Apr"
                            iMonth = 4
                        Case "May"
                            iMonth = 5
                        Case "Jun"
                            iMonth = 6
                        Case "Jul"
                            iMonth = 7
                        Case "Aug"
                            iMonth = 8
                        Case "Sep"
                            iMonth = 9
                        Case "Oct"
                            iMonth = 10
                        Case "Nov"
                            iMonth = 11
                        Case "Dec"
                            iMonth = 12
                    End Select

                    iDay = Val(aDate(1))
                    iYear = Val(aDate(2))

                    ' VB compares a String with Nothing as if it were "", so both an absent and an
                    ' empty time give midnight. Otherwise the time is "HH:MM" in 24-hour form.
                    If sTime <> Nothing Then
                        aTime = sTime.Split(":".ToCharArray)
                        iHour = Val(aTime(0))
                        iMinute = Val(aTime(1))
                    Else
                        iHour = 0
                        iMinute = 0
                    End If

                ' Netware text is parsed exactly like UNIX: month name, day and year, plus an
                ' optional "HH:MM" time.
                Case FTPSystemType.Netware
                    aDate = sDate.Split(" ".ToCharArray)
                    sMonth = aDate(0)
                    Select Case sMonth
                        Case "Jan"
                            iMonth = 1
                        Case "Feb"
                            iMonth = 2
                        Case "Mar"
                            iMonth = 3
                        Case "Apr"
                            iMonth = 4
                        Case "May"
                            iMonth = 5
                        Case "Jun"
                            iMonth = 6
                        Case "Jul"
                            iMonth = 7
                        Case "Aug"
                            iMonth = 8
                        Case "Sep"
                            iMonth = 9
                        Case "Oct"
                            iMonth = 10
                        Case "Nov"
                            iMonth = 11
                        Case "Dec"
                            iMonth = 12
                    End Select

                    iDay = Val(aDate(1))
                    iYear = Val(aDate(2))

                    If sTime <> Nothing Then
                        aTime = sTime.Split(":".ToCharArray)
                        iHour = Val(aTime(0))
                        iMinute = Val(aTime(1))
                    Else
                        iHour = 0
                        iMinute = 0
                    End If

                Case FTPSystemType.Windows
                    ' Windows dates are "MM-DD-YY" with a numeric month.
                    aDate = sDate.Split("-".ToCharArray)
                    iMonth = Val(aDate(0))
                    iDay = Val(aDate(1))
                    iYear = Val(aDate(2))
                    ' Two-digit year pivot on the current year: a value above the current year's
                    ' last two digits becomes 19xx, anything else 20xx. With the current year
                    ' ending in 30, "45" gives 1945, while "12" and "30" give 2012 and 2030.
                    If iYear > Today.Year Mod 100 Then
                        iYear = 1900 + iYear
                    Else
                        iYear = 2000 + iYear
                    End If

                    If sTime <> Nothing Then
                        ' Windows time is "hh:mm AM" or "hh:mm PM", split on the space. Any suffix
                        ' other than "AM" is handled as PM.
                        aTime = sTime.Split(" ".ToCharArray)
                        If aTime(1).ToUpper = "AM" Then
                            aTime = aTime(0).Split(":".ToCharArray)
                            ' 12 AM is midnight: "12:05 AM" gives 00:05, while "09:40 AM" stays
                            ' 09:40.
                            If Val(aTime(0)) < 12 Then
                                iHour = Val(aTime(0))
                            Else
                                iHour = 0
                            End If
                            iMinute = Val(aTime(1))
                        Else
                            aTime = aTime(0).Split(":".ToCharArray)
                            ' PM adds 12 except at 12 itself: "03:15 PM" gives 15:15, while "12:30
                            ' PM" stays 12:30.
                            If Val(aTime(0)) < 12 Then
                                iHour = Val(aTime(0)) + 12
                            Else
                                iHour = 12
                            End If
                            iMinute = Val(aTime(1))
                        End If
                    Else
                        iHour = 0
                        iMinute = 0
                    End If
            End Select


            ' Seconds are set to 0 because none of the parsed formats carries them.
            dtDate = New Date(iYear, iMonth, iDay, iHour, iMinute, 0)

        Catch ex As Exception
            Return Now
        End Try




        Return dtDate
    End Function
    ''' <summary>
    ''' Builds "dd Mon yyyy" with a two-digit day and an English month abbreviation. Day 5 of month
    ''' 3 gives "05 Mar" followed by the four-digit year. This order differs from the "Mon dd yyyy"
    ''' text that GetDate reads for UNIX.
    ''' </summary>
    Private Function GetDateString(ByVal dtDate As Date) As String
        Dim sDate As String
        sDate = Format(dtDate.Day, "00")
        Select Case dtDate.Month
            Case 1
                sDate = sDate & " " & "Jan"
            Case 2
                sDate = sDate & " " & "Feb"
            Case 3
                sDate = sDate & " " & "Mar"
            Case 4
                sDate = sDate & " " & "Apr"
            Case 5
                sDate = sDate & " " & "May"
            Case 6
                sDate = sDate & " " & "Jun"
            Case 7
                sDate = sDate & " " & "Jul"
            Case 8
                sDate = sDate & " " & "Aug"
            Case 9
                sDate = sDate & " " & "Sep"
            Case 10
                sDate = sDate & " " & "Oct"
            Case 11
                sDate = sDate & " " & "Nov"
            Case 12
                sDate = sDate & " " & "Dec"
        End Select
        sDate = sDate & " " & Format(dtDate.Year, "0000")

        Return sDate
    End Function
    ''' <summary>
    ''' 24-hour "HH:mm" with leading zeros, so 9:05 gives "09:05".
    ''' </summary>
    Private Function GetTimeString(ByVal dtDate As Date) As String
        Return Format(dtDate.Hour, "00") & ":" & Format(dtDate.Minute, "00")
    End Function
    Private Function GetUniqueKey(ByVal sFileName As String) As String
        Dim oItem As Object
        oItem = mCol.Item(sFileName)

        If oItem Is Nothing Then
            Return sFileName
        Else
            Return GetUniqueKey(sFileName & "K1")
        End If
    End Function

End Class
End Namespace
