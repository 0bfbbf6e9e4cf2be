Imports AutoFTPManager

' The rules under the file manager's jobs: the FTP engine's listing parsers for the kinds of
' server lines it knows (CSocksFTPEngine.FormatListing, which picks the parser from the lines).
Public Class FileManagerRulesTests

    ' Each entry as "name|dir|size|date time".
    Private Shared Function Parse(ByVal sListing As String) As String()
        ProgramHost.Start()
        Return ProgramHost.UI(Function()
                                  Dim oList As cFTPDirList = DirectCast(ProgramHost.CallPrivate(New CSocksFTPEngine(), "FormatListing", sListing), cFTPDirList)
                                  Return Enumerable.Range(1, oList.Count()).Select(Function(i) oList.Item(i)).Select(Function(o) o.m_sFileName & "|" & o.m_bDirectory & "|" & o.m_lSize & "|" & o.m_sDate & " " & o.m_sTime).ToArray()
                              End Function)
    End Function

    <Fact>
    Public Sub UnixLinesGiveNamesFoldersSizesAndTimes()
        Assert.Equal({"docs|True|4096|14 Mar 2019 00:00", "read me.txt|False|1234|05 Jan 2021 00:00", "a.txt|False|77|07 Feb 2020 00:00"},
                     Parse("drwxr-xr-x    2 1000     1000         4096 Mar 14  2019 docs" & vbCrLf &
                           "-rw-r--r--    1 1000     1000         1234 Jan  5  2021 read me.txt" & vbCrLf &
                           "-rw-r--r--    1 owner                  77 Feb  7  2020 a.txt" & vbCrLf))
        ' A time instead of a year is this year's (or last year's, for a date still ahead).
        Assert.EndsWith(" 10:30", Parse("-rw-r--r--    1 1000     1000         9 Jan  1 10:30 new.txt" & vbCrLf)(0))
        ' A link line gives the name before the arrow, hyphens and all.
        Assert.Equal("web-link|False|7|14 Mar 2019 00:00", Parse("lrwxrwxrwx    1 1000     1000            7 Mar 14  2019 web-link -> my-docs" & vbCrLf)(0))
    End Sub

    <Fact>
    Public Sub WindowsLinesGiveNamesFoldersSizesAndTimes()
        Assert.Equal({"web site|True|0|15 Mar 2021 10:30", "index.html|False|2048|01 Dec 2020 15:05"},
                     Parse("03-15-21  10:30AM       <DIR>          web site" & vbCrLf &
                           "12-01-20  03:05PM                 2048 index.html" & vbCrLf))
    End Sub

    <Fact>
    Public Sub NetwareLinesGiveNamesFoldersSizesAndTimes()
        Assert.Equal({"docs|True|512|12 Jan 2019 00:00", "file.txt|False|1234|03 Feb 2020 00:00"},
                     Parse("d [RWCEAFMS] admin                512 Jan 12  2019 docs" & vbCrLf &
                           "- [RWCEAFMS] admin               1234 Feb 03  2020 file.txt" & vbCrLf))
    End Sub
End Class
