Imports System.IO
Imports System.Threading.Tasks
Imports AutoFTPManager

' backupinfo.bkf, the backup records that the wizards, the restore list and the scheduler share.
Public Class BackupFileTests
    Private Shared Function Record(ByVal sLabel As String, ByVal sProfile As String, ByVal ParamArray sNames() As String) As structBackupInfo
        Dim oRecord As New structBackupInfo
        oRecord.szBackupLabel = sLabel
        oRecord.szProfileName = sProfile
        oRecord.szDescription = "of " & sLabel
        oRecord.szDate = "12/15/2026 10:11:12"
        oRecord.szDestination = "/tmp/j-backup-records"
        oRecord.szStatus = "Completed"
        oRecord.bFolder = sNames.Length > 0
        oRecord.overwriteflag = True
        oRecord.infoFiles.iNoOfFiles = sNames.Length
        oRecord.infoFiles.arLstFileNames = New ArrayList(sNames)
        Return oRecord
    End Function

    ' Records written one after another are read back field by field, the list of names in its
    ' place; a label is found whatever its case, and the reader starts again after each search. The
    ' scheduler's look-up gives a record that asks for a new folder each time (one without names
    ' too) its label with the date and time added.
    <Fact>
    Public Sub RecordsAreReadBackAsWrittenAndFoundByLabel()
        ProgramHost.Start()
        ProgramHost.UI(Sub()
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(Record("j-backup-r1", "prof one", "*/tmp/j-backup-records/j-backup-r1/a.txt*5", "/tmp/j-backup-records/j-backup-r1/sub"))
                           oFile.writeBackupRecord(Record("j-backup-r2", "prof two"))
                           oFile.closeBackupFile()

                           oFile = New clsBackupFileHandling
                           Assert.True(oFile.checkForExistance("J-BACKUP-R2"))
                           Assert.False(oFile.checkForExistance("j-backup-r3"))
                           Assert.Equal("prof two", oFile.getProfileName("j-backup-r2"))
                           Dim oRead As structBackupInfo = oFile.getBackupInformation("j-backup-r1")
                           oFile.closeBackupFile()
                           Assert.Equal("prof one", oRead.szProfileName)
                           Assert.Equal("of j-backup-r1", oRead.szDescription)
                           Assert.Equal("12/15/2026 10:11:12", oRead.szDate)
                           Assert.Equal("/tmp/j-backup-records", oRead.szDestination)
                           Assert.Equal("Completed", oRead.szStatus)
                           Assert.True(oRead.bFolder)
                           Assert.True(oRead.overwriteflag)
                           Assert.Equal({"*/tmp/j-backup-records/j-backup-r1/a.txt*5", "/tmp/j-backup-records/j-backup-r1/sub"}, oRead.infoFiles.arLstFileNames.Cast(Of String))
                           oFile = New clsBackupFileHandling
                           ModFunction.m_iBackupRestoreFlag = 1
                           Try
                               oRead = oFile.getBackupInformation("j-backup-r2")
                           Finally
                               ModFunction.m_iBackupRestoreFlag = -1
                           End Try
                           oFile.closeBackupFile()
                           Assert.StartsWith("j-backup-r2_", oRead.szBackupLabel)
                       End Sub)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' ModuleMain.GetBackUpRecord (the scheduler's and the task dialog's look-up of a backup's
    ' profile) ends on a label that no record has, and leaves the file free for the next backup.
    <Fact>
    Public Sub TheLookUpOfABackupsProfileEndsAndLeavesTheFileFree()
        ProgramHost.Start()
        ProgramHost.UI(Sub()
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(Record("j-backup-r4", "prof four"))
                           oFile.closeBackupFile()
                       End Sub)
        Dim oFound As Task(Of String) = Task.Run(Function() ModuleMain.GetBackUpRecord("j-backup-r4"))
        Assert.True(oFound.Wait(20000))
        Assert.Equal("prof four", oFound.Result)
        Dim oMissing As Task(Of String) = Task.Run(Function() ModuleMain.GetBackUpRecord("j-backup-none"))
        Assert.True(oMissing.Wait(20000))
        Assert.Null(oMissing.Result)
        ProgramHost.UI(Sub()
                           Dim oFile As New clsBackupFileHandling
                           oFile.writeBackupRecord(Record("j-backup-r5", "prof five"))
                           Assert.True(oFile.checkForExistance("j-backup-r5"))
                           oFile.closeBackupFile()
                       End Sub)
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
