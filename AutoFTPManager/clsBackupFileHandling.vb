Imports System.IO
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions
Namespace AutoFTPManager
''' <summary>
''' backupinfo.bkf in the startup folder holds records of one value per line: label, profile,
''' description, date, remote flag, destination, compressed flag, status, folder flag, then
''' overwrite flag. When the folder flag is True, a file count and that many names come before the
''' overwrite flag. The reader and writer must keep this order, or every later record is misread.
''' </summary>
Public Class clsBackupFileHandling

    Private objReader As StreamReader
    Private objWriter As StreamWriter
    Public Sub New()
        Try
            objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")


        Catch ex As FileNotFoundException
            'If file is not present create it and open the reader.
            objWriter = New StreamWriter(New FileStream(Application.StartupPath & "\backupinfo.bkf", FileMode.CreateNew))
            objWriter.Close()
            objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")

        End Try

    End Sub


    ' This routine is called by Form delete instance, if u r deleting a backup from the backuplist in
    ' deletebackupinstance.vb form
    Public Function openBackupStreams()
        objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
    End Function


    'Brief Description of the Function:
    'Reads a single record from the file.Data is stored in structure array and a boolean value is returned
    'to specify success of the operation.Call for getting data from file needs to be placed in a loop till all
    'information is extracted from the file
    Public Function readBackupRecord() As structBackupInfo

        Try
            Dim structBackupInfo As New structBackupInfo()
            Dim counter As Integer

            TextReader.Synchronized(objReader)

            structBackupInfo.szBackupLabel = objReader.ReadLine()
            

            ' At end of file the reader is reopened at the start, so the next scan begins at the
            ' first record. Callers stop when the returned label is Nothing.
            If structBackupInfo.szBackupLabel Is Nothing Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return Nothing
            End If

            structBackupInfo.szProfileName = objReader.ReadLine()
            structBackupInfo.szDescription = objReader.ReadLine()
            structBackupInfo.szDate = objReader.ReadLine()
            ' Flags are stored as "True"/"False". A line CBool cannot parse throws and goes to the
            ' error dialog below.
            structBackupInfo.bRemoteBackup = CBool(objReader.ReadLine())
            structBackupInfo.szDestination = objReader.ReadLine()
            structBackupInfo.bCompressed = CBool(objReader.ReadLine())
            structBackupInfo.szStatus = objReader.ReadLine()
            structBackupInfo.bFolder = CBool(objReader.ReadLine())

            If structBackupInfo.bFolder Then
                ' The count sets how many of the following lines are names. A count of 3 means the
                ' next three lines are names and the fourth is the overwrite flag.
                structBackupInfo.infoFiles.iNoOfFiles = Convert.ToInt32(objReader.ReadLine())
                structBackupInfo.infoFiles.arLstFileNames = New ArrayList()

                For counter = 0 To structBackupInfo.infoFiles.iNoOfFiles - 1
                    structBackupInfo.infoFiles.arLstFileNames.Add(objReader.ReadLine())
                Next
            End If

            structBackupInfo.overwriteflag = CBool(objReader.ReadLine())
            Return structBackupInfo
        Catch generalerror As Exception
            ' After an error the dialog is shown and the function returns its default. The reader
            ' is left partway through a record.
            Dim senderrform As frmSendError
            senderrform = New frmSendError()
            With senderrform
                .FormNameForBug = "clsBackupFileHandling"
                .SubroutineNameForBug = "readBackupRecord"
                .ErrDescriptionForBug = generalerror.Message
                .Errn = -1
                .ErrStacktrace = generalerror.StackTrace
                .Errp = generalerror.Source
            End With
            senderrform.ShowDialog()
        End Try

    End Function

    ' Brief Description of the Function:
    'Writes the backupinfoRecord to the backupinfo.bkf file at the current pointer position
    'Synchronised because maybe different threads will be writting to the filw'

    Public Function writeBackupRecord(ByVal structBackup As structBackupInfo) As Boolean
        Try

            ' HAndle the work here so that we do not have to call the reader, writer everytime functiin is called
            'close the reader, walk to end , then open a writer and write there, then close writer
            objReader.Close()
            ' Append puts every record at the end. Records are never edited in place.
            objWriter = New StreamWriter(New FileStream(Application.StartupPath & "\backupinfo.bkf", FileMode.Append))
            Dim counter As Integer
            System.Threading.Monitor.Enter(objWriter)
            TextWriter.Synchronized(objWriter)

            objWriter.WriteLine(structBackup.szBackupLabel)
            objWriter.WriteLine(structBackup.szProfileName)
            objWriter.WriteLine(structBackup.szDescription)
            objWriter.WriteLine(structBackup.szDate)
            objWriter.WriteLine(structBackup.bRemoteBackup.ToString())
            objWriter.WriteLine(structBackup.szDestination)
            ' WriteLine of a Boolean writes the same "True"/"False" text that ToString gives on
            ' the other flags.
            objWriter.WriteLine(structBackup.bCompressed)
            objWriter.WriteLine(structBackup.szStatus)
            objWriter.WriteLine(structBackup.bFolder.ToString())

            If structBackup.bFolder Then

                objWriter.WriteLine(structBackup.infoFiles.iNoOfFiles.ToString())

                ' Writes iNoOfFiles names, not arLstFileNames.Count. The list must hold at least
                ' that many entries, or the error goes to the dialog.
                For counter = 0 To structBackup.infoFiles.iNoOfFiles - 1
                    objWriter.WriteLine(structBackup.infoFiles.arLstFileNames.Item(counter))
                Next
            End If
            objWriter.WriteLine(structBackup.overwriteflag.ToString())
            objWriter.Close()
            System.Threading.Monitor.Exit(objWriter)
        Catch ex As Exception
            ' Only an exception of exactly type IOException is rethrown. Derived types such as
            ' FileNotFoundException go to the error dialog.
            If (ex.GetType.Equals(GetType(IOException))) Then
                Throw ex
            Else
                Dim senderrform As frmSendError
                senderrform = New frmSendError()
                With senderrform
                    .FormNameForBug = "clsBackupFileHandling"
                    .SubroutineNameForBug = "writeBackupRecord"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                senderrform.ShowDialog()
                writeBackupRecord = False
            End If
        End Try

        ' reopen the reader again
        objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")

    End Function


    'checkForExistance:
    'This subroutine is used when a new backup location is to be added.If there are any existing records with
    'the same backuplabel,a true value is returned. The reading of the file object is reset at the end of the subroutine,
    'to facilitate another call. Opening and closing of the file reader is done by the class user.
    Public Function checkForExistance(ByVal szLabel As String) As Boolean
        Dim structBackupInfo As New structBackupInfo()

        TextReader.Synchronized(objReader)

        While True
            structBackupInfo = readBackupRecord()
            If structBackupInfo.szBackupLabel Is Nothing Then
                'Label could not be matched in the whole loop, return false
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return False
            End If

            ' Labels match regardless of case. The reader is reset on both exits, so the next call
            ' scans from the first record.
            If (structBackupInfo.szBackupLabel.ToLower() = szLabel.ToLower()) Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return True
            End If
        End While
    End Function

    'getBackupList:
    'This function is used to get the list of labels of backups present in the backupfile.
    'Only the records get stored in the arraylist whose profiles are currently present in the application.
    ' Synchronised() function is used to make the code threadsafe.
    Public Function getBackupList() As ArrayList
        Dim structBackupInfo As New structBackupInfo()
        Dim arlstBackupLabel As New ArrayList()
        Dim szProfileList() As String

        TextReader.Synchronized(objReader)

        Try
            szProfileList = GetProfileList()
        Catch generalerror As Exception
            ' A one-element array holding Nothing matches no record, so an unreadable profile list
            ' gives an empty result.
            szProfileList = New String(0) {}
        End Try

        While True
            structBackupInfo = readBackupRecord()
            If structBackupInfo.szBackupLabel Is Nothing Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return arlstBackupLabel
            End If

            'See if the profile is installed on this instance of application
            If checkProfileExistance(structBackupInfo.szProfileName, szProfileList) Then
                arlstBackupLabel.Add(structBackupInfo.szBackupLabel)
            End If
        End While

    End Function

    'checkProfileExistance:
    'This function is called by the getbackuplist function to see if the profile, the details related to which 
    'are present in record , is currently present in the application. If it is present, function returns true else
    'returns false.
    Private Function checkProfileExistance(ByVal szProfileName As String, ByVal szProfileList() As String) As Boolean

        If Not (szProfileList Is Nothing) Then
            Dim counter As Integer

            For counter = 0 To szProfileList.Length - 1
                If Not szProfileList(counter) Is Nothing And Not szProfileName Is Nothing Then
                    If (szProfileList(counter) = szProfileName) Then
                        ' A quick-connect profile is excluded even when its name matches.
                        If isQuickConnectProfile(GetProfileDescForName(szProfileList(counter))) = False Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function

    'getProfileName:
    ' This function is used to get the appropriate profile name as it is stored in the backupfile
    ' corresponding to a particular backup label.
    ' Synchronized(ojbReader) is used to make code Threadsafe.
    Public Function getProfileName(ByVal szLabel As String) As String
        Dim structBackupInfo As New structBackupInfo()

        TextReader.Synchronized(objReader)

        While True
            structBackupInfo = readBackupRecord()
            If structBackupInfo.szBackupLabel Is Nothing Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return Nothing
            End If

            ' Labels match regardless of case. Returns Nothing when no record matches.
            If (structBackupInfo.szBackupLabel.ToLower() = szLabel.ToLower()) Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                Return structBackupInfo.szProfileName
            End If
        End While

    End Function

    'getBackupInformation:
    ' This function is used to get the appropriate backup information related to the backup label.
    ' Synchronized(ojbReader) is used to make code Threadsafe.
    Public Function getBackupInformation(ByVal szLabel As String) As structBackupInfo
        Dim structBackupInfo As New structBackupInfo()

        TextReader.Synchronized(objReader)

        While True
            structBackupInfo = readBackupRecord()
            If structBackupInfo.szBackupLabel Is Nothing Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                ' When no label matches, an empty structure with a Nothing label is returned.
                Return New structBackupInfo
            End If

            ' This match is case-sensitive, unlike checkForExistance and getProfileName.
            If (structBackupInfo.szBackupLabel = szLabel) Then
                objReader.Close()
                'open reader again to start afresh
                objReader = New StreamReader(Application.StartupPath & "\backupinfo.bkf")
                ' Logic : Inside this function, if you are restoring ,, if overwriting is True then, change the
                ' label name and archivename that is returned to UIL by adding the current data time to the backup
                ' label and archive name
                If structBackupInfo.overwriteflag = True And ModFunction.m_iBackupRestoreFlag = 1 Then
                    Dim iFileIndex As Long
                    Dim szSuffixedLabel As String
                    Dim szTodaysDate As String
                    Dim szTodaysTime As String
                    Dim dtToday As Date
                    Dim dtNow As Date
                    dtToday = Today()
                    dtNow = TimeOfDay()

                    
                    ' Suffix format is "_M-D-YYYY H.m" with no zero padding, so 9:05 becomes
                    ' "9.5".
                    szTodaysDate = "_" & dtToday.Month & "-" & dtToday.Day & "-" & dtToday.Year & " "
                    szTodaysTime = dtNow.Hour() & "." & dtNow.Minute()
                    ' In each file name only the first case-sensitive occurrence of the label is
                    ' replaced with this suffixed label. Names without the label are unchanged.
                    szSuffixedLabel = szLabel & szTodaysDate & szTodaysTime


                    'Used in MainForm.vb
                    structBackupInfo.szBackupLabel = structBackupInfo.szBackupLabel & szTodaysDate & szTodaysTime

                    'Must change the archive name and the structbackupinfo.arlstfilenames

                    For iFileIndex = 0 To structBackupInfo.infoFiles.iNoOfFiles - 1
                        ' Replace the first occurrence of the label
                        structBackupInfo.infoFiles.arLstFileNames.Item(iFileIndex) = Replace(structBackupInfo.infoFiles.arLstFileNames.Item(iFileIndex), szLabel, szSuffixedLabel, 1, 1)
                    Next


                End If
                Return structBackupInfo
            End If
        End While

    End Function

    ' This routine is called by Form delete instance, if u r deleting a backup from the backuplist in
    ' deletebackupinstance.vb form
    Public Sub closeBackupFile()
        ' Reads fail after this until openBackupStreams reopens the reader.
        objReader.Close()
    End Sub
End Class
End Namespace
