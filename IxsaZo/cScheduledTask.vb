' Maintains an encrypted task file whose first line is a record count and whose later lines are
' "?"-separated tasks with a sequence number in field 0, a name or backup label in field 1, a code
' in field 2 and a value in field 3. ConvertTaskFile drops "<all>" tasks, DisableTasksForProfiles
' sets field 3 to "0" on tasks not tied to a given profile, and RemoveTasksForCleanup drops
' code-"3" tasks. Each decrypts every line with modEncryptDecrypt.CryptString, renumbers the
' surviving records from 1 and overwrites the file with a fresh count. DisableTasksForProfiles
' first fills the shared backupinfo table through objreader, GetBackups and readbackup to map
' backup labels to profile names.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.io.directory
Public Class cScheduledTask
    Public Const g_sTaskFileSep As String = "?"

    ''' <summary>
    ''' Opened only by DisableTasksForProfiles, then read to the end and closed by GetBackups;
    ''' readbackup needs it open.
    ''' </summary>
    Private objreader As StreamReader
    ''' <summary>
    ''' Filled by GetBackups; only the first backupCount entries are valid.
    ''' </summary>
    Private backupinfo() As CBackupconverter.structBackupInfo
    Private backupCount As Integer



    ''' <summary>
    ''' Leaves the file untouched when it is missing, its header count is 0 or less, or no record
    ''' has "&lt;all&gt;" in field 1 in any letter case.
    ''' </summary>
    Public Function ConvertTaskFile(ByVal szfilename As String)

        Dim taskLines() As String, profiledata() As String, bIsAll As Boolean
        Dim Index As Integer, NumRecs As Integer, newRecord As String, rdbTaskFile As StreamReader
        Dim X As Integer, OutRecord As Integer, tfWrite As StreamWriter
        Dim Y As Integer
        Dim profiles() As String
        Try
            ' if the file name does not exist
            If Not File.Exists(szfilename) Then
                Exit Function
            End If

            rdbTaskFile = New StreamReader(szfilename)
            ' The array is always one slot larger than the lines read. After k records the last
            ' index is k+1, so the record loops stop at UBound(taskLines) - 1.
            ReDim Preserve taskLines(1)

            bIsAll = False
            'taskLines(0) is the number of tasks scheduled.
            Index = 1
            taskLines(0) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            ' A non-numeric header makes Convert.ToInt32 throw, and the Catch closes the reader.
            If (Convert.ToInt32(taskLines(0)) <= 0) Then
                rdbTaskFile.Close()
                Exit Function
            End If

            While rdbTaskFile.Peek() <> -1
                ReDim Preserve taskLines(Index + 1)
                Index = Index + 1
                taskLines(Index - 1) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            End While
            rdbTaskFile.Close()

            NumRecs = Convert.ToInt32(taskLines(0))

            ' This search trusts the header count, while the rebuild walks every line actually
            ' read.
            For X = 1 To NumRecs
                profiledata = Split(taskLines(X), g_sTaskFileSep, -1)

                If String.Compare(profiledata(1).ToLower(), "<all>") = 0 Then
                    bIsAll = True
                End If

            Next

            If (bIsAll = True) Then
                OutRecord = 1
                For X = 1 To UBound(taskLines) - 1
                    profiledata = Split(taskLines(X), g_sTaskFileSep, -1)
                    If String.Compare(profiledata(1).ToLower(), "<all>") = 0 Then
                        Continue For
                    Else
                        newRecord = ""
                        ' Field 0 becomes the running output number. After the For loop Y equals
                        ' UBound(profiledata), so the last element is added without a separator:
                        ' "7?a?b?" with OutRecord 1 becomes "1?" & "a?" & "b?" & "" = "1?a?b?".
                        newRecord = Convert.ToString(OutRecord) & g_sTaskFileSep
                        For Y = 1 To UBound(profiledata) - 1
                            newRecord = newRecord & profiledata(Y) & g_sTaskFileSep
                        Next
                        newRecord = newRecord & profiledata(Y)

                        ' Grows by one slot per kept record: ReDim profiles(0) gives length 1, and
                        ' each ReDim Preserve to the old Length adds one.
                        If profiles Is Nothing Then
                            ReDim profiles(0)
                        Else
                            ReDim Preserve profiles(profiles.Length)
                        End If
                        profiles(profiles.Length - 1) = newRecord
                        OutRecord = OutRecord + 1
                    End If
                Next
                ' Now write the new profiles to the task file.

                If profiles Is Nothing Then
                    ' With every record dropped, the header becomes "0" and the write loop runs
                    ' for X = 0 To -1, writing nothing.
                    profiles = New String() {}
                End If
                tfWrite = New StreamWriter(szfilename)
                tfWrite.WriteLine(modEncryptDecrypt.CryptString(Convert.ToInt16(profiles.Length), True))
                For X = 0 To UBound(profiles)

                    tfWrite.WriteLine(modEncryptDecrypt.CryptString(profiles(X), True))

                Next
                tfWrite.Close()

            End If



        Catch ex As Exception
            If Not rdbTaskFile Is Nothing Then rdbTaskFile.Close()
            If Not tfWrite Is Nothing Then tfWrite.Close()
        End Try

    End Function

    ''' <summary>
    ''' Field 1 of a non-backup task (field 2 not "2") is compared with profilename ignoring case; a
    ''' backup task's label is mapped through backupinfo and compared case-sensitively with
    ''' DescProfilename. Every task is kept and renumbered; matching ones keep field 3 as read.
    ''' </summary>
    Public Function DisableTasksForProfiles(ByVal profilename As String, ByVal szFilename As String, ByVal backupfileName As String, ByVal DescProfilename As String)

        Dim taskLines() As String, profiledata() As String, bIsAll As Boolean
        Dim Index As Integer, NumRecs As Integer, newRecord As String, rdbTaskFile As StreamReader
        Dim X As Integer, OutRecord As Integer, tfWrite As StreamWriter
        Dim Y As Integer, backuplabel As String
        Dim profiles() As String
        Try
            ' if the file name does not exist
            If Not File.Exists(szFilename) Then
                Exit Function
            End If

            rdbTaskFile = New StreamReader(szFilename)
            ReDim Preserve taskLines(1)

            bIsAll = False
            'taskLines(0) is the number of tasks scheduled.
            Index = 1
            taskLines(0) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            If (Convert.ToInt32(taskLines(0)) <= 0) Then
                rdbTaskFile.Close()
                Exit Function
            End If

            While rdbTaskFile.Peek() <> -1
                ReDim Preserve taskLines(Index + 1)
                Index = Index + 1
                taskLines(Index - 1) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            End While
            rdbTaskFile.Close()

            NumRecs = Convert.ToInt32(taskLines(0))
            OutRecord = 1

            ' find out the backups
            ' need to do this only once and also only if there is any backup task.
            For X = 1 To NumRecs
                profiledata = Split(taskLines(X), g_sTaskFileSep, -1)
                If profiledata(2) = "2" Then
                    ' When no task has code "2" the backup file is never opened and backupinfo is
                    ' not consulted.
                    objreader = New StreamReader(backupfileName)
                    GetBackups()
                    Exit For
                End If
            Next X
            For X = 1 To UBound(taskLines) - 1
                profiledata = Split(taskLines(X), g_sTaskFileSep, -1)
                If profiledata(2) <> "2" Then
                    If String.Compare(profiledata(1).ToLower(), profilename.ToLower()) <> 0 Then
                        profiledata(3) = "0"
                    End If
                Else
                    ' An unknown label yields Nothing, which String.Compare ranks below any
                    ' string, so that task also gets "0" unless DescProfilename is Nothing too.
                    backuplabel = GetProfileNameForBackup(profiledata(1))
                    If (String.Compare(DescProfilename, backuplabel) <> 0) Then
                        profiledata(3) = "0"

                    End If
                End If
                newRecord = ""
                newRecord = Convert.ToString(OutRecord) & g_sTaskFileSep
                For Y = 1 To UBound(profiledata) - 1
                    newRecord = newRecord & profiledata(Y) & g_sTaskFileSep
                Next
                newRecord = newRecord & profiledata(Y)

                If profiles Is Nothing Then
                    ReDim profiles(0)
                Else
                    ReDim Preserve profiles(profiles.Length)
                End If
                profiles(profiles.Length - 1) = newRecord
                OutRecord = OutRecord + 1
            Next
            ' Now write the new profiles to the task file.

            tfWrite = New StreamWriter(szFilename)
            tfWrite.WriteLine(modEncryptDecrypt.CryptString(Convert.ToInt16(profiles.Length), True))
            For X = 0 To UBound(profiles)

                tfWrite.WriteLine(modEncryptDecrypt.CryptString(profiles(X), True))

            Next
            tfWrite.Close()

        Catch ex As Exception
            If Not rdbTaskFile Is Nothing Then rdbTaskFile.Close()
            If Not tfWrite Is Nothing Then tfWrite.Close()
        End Try

    End Function
    ''' <summary>
    ''' Linear search: the first entry with a matching label wins, and Nothing is returned when none
    ''' matches. Only the first backupCount entries are searched, which skips the empty slot GetBackups leaves
    ''' at the end.
    ''' </summary>
    Private Function GetProfileNameForBackup(ByVal backuplabel As String) As String
        Dim X As Short
        For X = 0 To backupCount - 1
            If backupinfo(X).szBackupLabel = backuplabel Then
                Return backupinfo(X).szProfileName
            End If
        Next
    End Function

    ''' <summary>
    ''' Called by GetBackups once per record; a record takes ten lines, plus a count line and that
    ''' many names for a folder, so a folder with two files takes 13. On a failed conversion the
    ''' outer Catch returns the partly filled info, and the next call resumes wherever the reader
    ''' stopped.
    ''' </summary>
    Public Function readbackup() As CBackupconverter.structBackupInfo

        ' Init the structure
        Dim info As New CBackupconverter.structBackupInfo()
        Dim szTemp As String

        Try
            ' Label
            info.szBackupLabel = objreader.ReadLine()

            ' Profile name
            info.szProfileName = objreader.ReadLine()

            ' Description
            info.szDescription = objreader.ReadLine()

            ' Date
            info.szDate = objreader.ReadLine()

            ' Remote backup
            info.bRemoteBackup = CBool(objreader.ReadLine())

            'Destination
            info.szDestination = objreader.ReadLine()

            'Compressed
            info.bCompressed = CBool(objreader.ReadLine())

            'Status
            info.szStatus = objreader.ReadLine()

            'Is it a folder
            info.bFolder = CBool(objreader.ReadLine())

            If info.bFolder = True Then

                'If yes then get the number of files and then read the file info

                info.infoFiles.iNoOfFiles = Convert.ToInt32(objreader.ReadLine())
                info.infoFiles.arLstFileNames = New ArrayList
                For index As Integer = 0 To info.infoFiles.iNoOfFiles - 1
                    info.infoFiles.arLstFileNames.Add(objreader.ReadLine())
                Next

            End If

            ' Consumed before conversion so the reader stays aligned; an unconvertible value
            ' leaves overwriteflag False instead of aborting.
            szTemp = objreader.ReadLine()
            ' Get the overwrite flag from the last line.

            Try

                info.overwriteflag = CBool(szTemp)
            Catch ex As Exception
                info.overwriteflag = False
            End Try

        Catch ex As Exception

        End Try


        Return info

    End Function

    ''' <summary>
    ''' Fills backupinfo until the end of the stream and leaves backupCount as the number of records read. The
    ''' array ends with one unused slot. The reader is closed afterwards, so it cannot be read
    ''' again.
    ''' </summary>
    Private Function GetBackups()

        backupCount = 0
        ' Peek is the only stop condition, so trailing partial lines still add an entry filled as
        ' far as readbackup got.
        While objreader.Peek <> -1

            ReDim Preserve backupinfo(backupCount + 1)
            backupCount = backupCount + 1

            backupinfo(backupCount - 1) = readbackup()

        End While
        objreader.Close()
    End Function

    ''' <summary>
    ''' Unlike ConvertTaskFile it rewrites whenever the header count is positive, even if nothing is
    ''' dropped. Example: codes 1, 3, 2 leave two records numbered 1 and 2 under a header of 2.
    ''' </summary>
    Public Function RemoveTasksForCleanup(ByVal szFileName As String)

        Dim taskLines() As String, profiledata() As String, bIsAll As Boolean
        Dim Index As Integer, NumRecs As Integer, newRecord As String, rdbTaskFile As StreamReader
        Dim X As Integer, OutRecord As Integer, tfWrite As StreamWriter
        Dim Y As Integer
        Dim profiles() As String
        Try
            ' if the file name does not exist
            If Not File.Exists(szFileName) Then
                Exit Function
            End If

            rdbTaskFile = New StreamReader(szFileName)
            ReDim Preserve taskLines(1)

            bIsAll = False
            'taskLines(0) is the number of tasks scheduled.
            Index = 1
            taskLines(0) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            If (Convert.ToInt32(taskLines(0)) <= 0) Then
                rdbTaskFile.Close()
                Exit Function
            End If

            While rdbTaskFile.Peek() <> -1
                ReDim Preserve taskLines(Index + 1)
                Index = Index + 1
                taskLines(Index - 1) = modEncryptDecrypt.CryptString(rdbTaskFile.ReadLine, False)
            End While
            rdbTaskFile.Close()

            NumRecs = Convert.ToInt32(taskLines(0))
            OutRecord = 1

            For X = 1 To UBound(taskLines) - 1
                profiledata = Split(taskLines(X), g_sTaskFileSep, -1)
                If profiledata(2) <> "3" Then
                    newRecord = ""
                    newRecord = Convert.ToString(OutRecord) & g_sTaskFileSep
                    For Y = 1 To UBound(profiledata) - 1
                        newRecord = newRecord & profiledata(Y) & g_sTaskFileSep
                    Next
                    newRecord = newRecord & profiledata(Y)

                    If profiles Is Nothing Then
                        ReDim profiles(0)
                    Else
                        ReDim Preserve profiles(profiles.Length)
                    End If
                    profiles(profiles.Length - 1) = newRecord
                    OutRecord = OutRecord + 1
                End If
            Next
            ' Now write the new profiles to the task file.

            If profiles Is Nothing Then
                ' Dropping every task leaves only the encrypted count "0".
                profiles = New String() {}
            End If
            tfWrite = New StreamWriter(szFileName)
            tfWrite.WriteLine(modEncryptDecrypt.CryptString(Convert.ToInt16(profiles.Length), True))
            For X = 0 To UBound(profiles)

                tfWrite.WriteLine(modEncryptDecrypt.CryptString(profiles(X), True))

            Next
            tfWrite.Close()

        Catch ex As Exception
            If Not rdbTaskFile Is Nothing Then rdbTaskFile.Close()
            If Not tfWrite Is Nothing Then tfWrite.Close()
        End Try

    End Function

End Class
