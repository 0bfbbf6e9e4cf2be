Imports System.IO
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' The rules that an automated transfer (issue 8) follows: the profile's action table, its ignore
' and include lists, its time zone offset and the unregistered copy's limits; each through a
' transfer started from the main window's toolbar.
Public Class SyncRuleTests

    ' The queue's rows as "file|reason|action" with the file relative to its side's folder.
    Private Shared Function Rows(ByVal oSite As SyncSite, ByVal oQueue As List(Of String())) As List(Of String)
        Dim sLocal As String = oSite.Local.Replace("/", "\") & "\"
        Return oQueue.Select(Function(r) r(0).Replace(sLocal, "").Replace(oSite.Local & "/", "").Replace(oSite.RemotePath & "/", "") & "|" & r(1) & "|" & r(2)).OrderBy(Function(r) r).ToList()
    End Function

    <Fact>
    Public Sub SizeRuleReplacesTheSmallerCopyAndLeavesEqualSizesAlone()
        Dim oSite As New SyncSite("size")
        oSite.Profile.m_actionrule = eActionRules.SIZE
        oSite.Profile.m_ilsize = 1
        oSite.Profile.m_irsize = 3
        oSite.LocalFile("localbig.txt", "larger local copy", 3)
        oSite.RemoteFile("localbig.txt", "remote")
        oSite.LocalFile("remotebig.txt", "local")
        oSite.RemoteFile("remotebig.txt", "larger remote copy", 3)
        oSite.LocalFile("samesize.txt", "aaaa", 3)
        oSite.RemoteFile("samesize.txt", "bbbb")

        Assert.Equal({"localbig.txt|File found, Local file is larger than remote file|Upload",
                      "remotebig.txt|File found, Remote file is larger than Local file|Download"}, Rows(oSite, oSite.Scan()))
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Equal("larger local copy", oSite.RemoteText("localbig.txt"))
        Assert.Equal("larger remote copy", oSite.LocalText("remotebig.txt"))
        Assert.Equal("aaaa", oSite.LocalText("samesize.txt"))
        Assert.Equal("bbbb", oSite.RemoteText("samesize.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    <Fact>
    Public Sub FilesOnOneSideOnlyAreDeletedThereWhenTheRulesSaySo()
        Dim oSite As New SyncSite("delete")
        oSite.Profile.m_iRfnp = 5
        oSite.Profile.m_iLfnp = 7
        oSite.LocalFile("lonely.txt", "local only")
        oSite.LocalFile("lfolder/in.txt", "local folder")
        oSite.RemoteFile("alone.txt", "remote only")
        oSite.RemoteFile("rfolder/in.txt", "remote folder")
        oSite.LocalFile("both.txt", "both", 2)
        oSite.RemoteFile("both.txt", "both", 2)

        Dim oRows As List(Of String) = Rows(oSite, oSite.Scan())
        Assert.Contains("lonely.txt|File not found on Remote|Delete local file", oRows)
        Assert.Contains("alone.txt|File not found on Local|Delete remote file", oRows)
        Assert.Contains("rfolder/in.txt|File not found on Local|Delete remote file", oRows)
        Assert.Equal("Automated Transfer Completed ", oSite.Transfer())
        Assert.Null(oSite.LocalText("lonely.txt"))
        Assert.Null(oSite.RemoteText("alone.txt"))
        Assert.Null(oSite.RemoteText("lonely.txt"))
        Assert.Null(oSite.LocalText("alone.txt"))
        ' The folders that held only such files go with them.
        Assert.False(Directory.Exists(Path.Combine(oSite.Local, "lfolder")))
        Assert.False(Directory.Exists(Path.Combine(oSite.Remote, "rfolder")))
        Assert.False(Directory.Exists(Path.Combine(oSite.Remote, "lfolder")))
        Assert.False(Directory.Exists(Path.Combine(oSite.Local, "rfolder")))
        Assert.Equal("both", oSite.LocalText("both.txt"))
        Assert.Equal("both", oSite.RemoteText("both.txt"))
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
