' Tests three converters on temporary data files written with WriteEncrypted: a count line, then
' records of '?'-separated fields. Each test runs the converter on a file and compares the
' decrypted result, or the raw bytes where nothing may change. The three classes never share
' files.
Imports System.IO
Imports Xunit

Public Class ProfileUpdateTests
    ' A record of the older format: 35 fields, the folder "/data/" just before the first empty field.
    Private Shared Function OldRecord() As String()
        Dim f(34) As String
        For i As Integer = 0 To 34 : f(i) = "0" : Next
        ' Every other field is "0", so index 6 is the first empty field and "/data/" at index 5
        ' sits just before it.
        f(0) = "1" : f(1) = "site" : f(5) = "/data/" : f(6) = ""
        f(22) = "6" : f(23) = "4" : f(32) = "2" : f(33) = "8" : f(34) = "1"
        Return f
    End Function

    <Fact>
    Public Sub OldProfileIsUpgradedToTheCurrentFields()
        Dim sFile As String = TempFile()
        ' The trailing "?" makes the record split into 36 parts, the last one empty.
        WriteEncrypted(sFile, "1", String.Join("?", OldRecord()) & "?")

        Call New IxsaZo.CProfileUpdate().modifyprofile(sFile)

        Dim lines() As String = ReadEncrypted(sFile)
        Assert.Equal("1", lines(0))
        Dim f() As String = lines(1).Split("?"c)
        ' The expected record has 40 fields plus the trailing empty one. The folder loses its
        ' final slash. Fields 22, 23, 32 and 33 each drop by one (6→5, 4→3, 2→1, 8→7).
        Assert.Equal(41, f.Length)
        Assert.Equal("/data", f(5))
        Assert.Equal("1", f(18))
        Assert.Equal({"5", "3", "11", "15", "1"}, {f(22), f(23), f(24), f(25), f(26)})
        Assert.Equal({"1", "7"}, {f(32), f(33)})
        Assert.Equal({" 0", " 0", " 0", " 1", "-1", ""}, {f(35), f(36), f(37), f(38), f(39), f(40)})
    End Sub

    <Fact>
    Public Sub CurrentProfileAndBrokenFileAreLeftAsTheyAre()
        Dim sFile As String = TempFile()
        WriteEncrypted(sFile, "1", String.Join("?", OldRecord()) & "?")
        Call New IxsaZo.CProfileUpdate().modifyprofile(sFile)
        ' A second run over an already upgraded file must leave every byte as it was.
        Dim before() As Byte = File.ReadAllBytes(sFile)
        Call New IxsaZo.CProfileUpdate().modifyprofile(sFile)
        Assert.Equal(before, File.ReadAllBytes(sFile))

        ' A record without an empty field has no folder to find: the file stays untouched.
        WriteEncrypted(sFile, "1", "1?site?host?")
        before = File.ReadAllBytes(sFile)
        Call New IxsaZo.CProfileUpdate().modifyprofile(sFile)
        Assert.Equal(before, File.ReadAllBytes(sFile))
    End Sub
End Class

Public Class BackupConverterTests
    ''' <summary>
    ''' LocalFolder has 13 lines, LocalFile 9 and Remote 10. Remote is the only record with "True"
    ''' in its fifth line.
    ''' </summary>
    Private Shared ReadOnly LocalFolder() As String = {"A", "p1", "docs", "1/2/2026", "False", "/backups", "False", "Completed", "True", "2", "a.txt", "b.txt", "True"}
    Private Shared ReadOnly LocalFile() As String = {"C", "p2", "", "1/3/2026", "False", "/backups", "False", "Completed", "False"}
    Private Shared ReadOnly Remote() As String = {"B", "p1", "", "1/4/2026", "True", "/remote", "False", "Completed", "False", "False"}

    <Fact>
    Public Sub RemoteBackupsAndTheirTasksAreDropped()
        Dim sBkf As String = TempFile(), sTasks As String = TempFile()
        File.WriteAllLines(sBkf, LocalFile.Concat(LocalFolder).Concat(Remote).ToArray())
        WriteEncrypted(sTasks, "3", "1?A?2?1?1?x?y?0", "2?B?2?1?1?x?y?0", "3?p1?1?1?2?x?y?0")

        Call New IxsaZo.CBackupconverter().convertbackupfile(sBkf, sTasks)

        ' A file record without an overwrite line is written back with one, as every record has.
        Assert.Equal(LocalFile.Concat({"False"}).Concat(LocalFolder).ToArray(), File.ReadAllLines(sBkf))
        ' The task naming B is removed, the count falls from 3 to 2, and the former task 3 is
        ' renumbered 2.
        Assert.Equal({"2", "1?A?2?1?1?x?y?0", "2?p1?1?1?2?x?y?0"}, ReadEncrypted(sTasks))

        ' When every task belongs to a dropped backup, the task file keeps its count line.
        File.WriteAllLines(sBkf, Remote)
        WriteEncrypted(sTasks, "1", "1?B?2?1?1?x?y?0")
        Call New IxsaZo.CBackupconverter().convertbackupfile(sBkf, sTasks)
        Assert.Equal({"0"}, ReadEncrypted(sTasks))
    End Sub
End Class

Public Class ScheduledTaskTests
    <Fact>
    Public Sub AllProfilesTasksAndCleanupTasksAreRemoved()
        Dim sTasks As String = TempFile()
        ' Task 2 names "<ALL>" and task 3 has 3 in its third field. Both conversions below remove
        ' one task each and renumber what remains.
        WriteEncrypted(sTasks, "3", "1?p1?1?1?1?x?y?0", "2?<ALL>?1?1?1?x?y?0", "3?p2?3?1?1?x?y?0")
        Dim oTasks As New IxsaZo.cScheduledTask
        oTasks.ConvertTaskFile(sTasks)
        Assert.Equal({"2", "1?p1?1?1?1?x?y?0", "2?p2?3?1?1?x?y?0"}, ReadEncrypted(sTasks))
        oTasks.RemoveTasksForCleanup(sTasks)
        Assert.Equal({"1", "1?p1?1?1?1?x?y?0"}, ReadEncrypted(sTasks))

        ' When no task is left, the file keeps its count line.
        WriteEncrypted(sTasks, "1", "1?<ALL>?1?1?1?x?y?0")
        ' The only task names "<ALL>", so after the conversion the file holds just the count "0".
        oTasks.ConvertTaskFile(sTasks)
        Assert.Equal({"0"}, ReadEncrypted(sTasks))
        WriteEncrypted(sTasks, "1", "1?p2?3?1?1?x?y?0")
        oTasks.RemoveTasksForCleanup(sTasks)
        Assert.Equal({"0"}, ReadEncrypted(sTasks))
    End Sub

    <Fact>
    Public Sub TasksOfOtherProfilesAreDisabled()
        Dim sTasks As String = TempFile(), sBkf As String = TempFile()
        File.WriteAllLines(sBkf, {"A", "p1", "", "d", "False", "/b", "False", "Completed", "False", "False",
                                  "Z", "p2", "", "d", "False", "/b", "False", "Completed", "False", "False"})
        ' Task 1 is stored as "P1", in a different case from the profile argument.
        WriteEncrypted(sTasks, "4", "1?P1?1?1?1?x?y?0", "2?p2?1?1?1?x?y?0", "3?A?2?1?1?x?y?0", "4?Z?2?1?1?x?y?0")

        Call New IxsaZo.cScheduledTask().DisableTasksForProfiles("p1", sTasks, sBkf, "p1")

        ' Only the fourth field changes, from 1 to 0. Tasks 1 and 3 stay enabled: task 1's profile
        ' differs only in case, and task 3 names backup A, which belongs to p1. Task 2 (profile
        ' p2) and task 4 (backup Z, profile p2) are disabled.
        Assert.Equal({"4", "1?P1?1?1?1?x?y?0", "2?p2?1?0?1?x?y?0", "3?A?2?1?1?x?y?0", "4?Z?2?0?1?x?y?0"}, ReadEncrypted(sTasks))
    End Sub

    <Fact>
    Public Sub EmptyOrMissingTaskFileIsLeftAlone()
        Dim sTasks As String = TempFile()
        WriteEncrypted(sTasks, "0")
        Dim before() As Byte = File.ReadAllBytes(sTasks)
        Call New IxsaZo.cScheduledTask().RemoveTasksForCleanup(sTasks)
        ' A file holding only the count "0" stays byte-for-byte the same.
        Assert.Equal(before, File.ReadAllBytes(sTasks))
        Dim sMissing As String = TempFile()
        Call New IxsaZo.cScheduledTask().ConvertTaskFile(sMissing)
        ' The conversion must not create a file that does not exist.
        Assert.False(File.Exists(sMissing))
    End Sub
End Class
