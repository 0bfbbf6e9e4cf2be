''' <summary>
''' Rewrites a backup record file so that it keeps only records that are neither compressed nor
''' remote, then removes tasks from an encrypted task file whose field 1 names a dropped backup
''' label. convertbackupfile reads every record through readbackup, reopens the same file for
''' writing, writes the kept records through writeBackupRecord, and then calls
''' DeleteTasksForDeletedBackups. readbackup and writeBackupRecord use the shared objreader,
''' objwriter and previousstring fields, so the matching stream must be open before either is
''' called. convertbackupfile returns True, or False when one of its own steps throws.
''' </summary>
Public Class CBackupconverter
	Public Structure structFiles
		Public iNoOfFiles As Integer
		Public arLstFileNames As System.Collections.ArrayList
	End Structure
	
	Public Structure structBackupInfo
		Public szBackupLabel As String
		Public szProfileName As String
		Public szDescription As String
		Public szDate As String
		Public bRemoteBackup As Boolean
		Public szDestination As String
		Public bCompressed As Boolean
		Public szStatus As String
		Public bFolder As Boolean
		Public infoFiles As structFiles
		Public overwriteflag As Boolean 'appended variable
	End Structure
	
	Public bUpdatedBkf As Boolean = False
	''' <summary>
	''' Holds a line that readbackup read ahead and that belongs to the next record as its label; an
	''' empty value means the label is read from the stream.
	''' </summary>
	Dim previousstring As String
	Dim objreader As System.IO.StreamReader
	Dim objwriter As System.IO.StreamWriter

	Function convertbackupfile(ByVal filename As String, ByVal szTaskFileName As String)
		Dim arrBackup() As structBackupInfo
		Dim deletedBackups As Hashtable
		Try
			deletedBackups = New Hashtable
			objreader = New System.IO.StreamReader(filename)
			Dim iBackupIndex As Short = 0
			previousstring = ""
			'Read all the data from the file
			Do While objreader.Peek <> -1
				' The array stays one slot larger than the records read, so the write loop runs
				' only to iBackupIndex - 1.
				ReDim Preserve arrBackup(iBackupIndex + 1)
				iBackupIndex += 1
				arrBackup(iBackupIndex - 1) = readbackup()
			Loop
			objreader.Close()
			
			'When done reading all the data overwrite with modified data
			objwriter = New System.IO.StreamWriter(filename)
			Dim i As Short
			For i = 0 To iBackupIndex - 1
				If arrBackup(i).bCompressed = True Or arrBackup(i).bRemoteBackup = True Then
					' Hashtable.Add throws on a repeated label, which ends in a False return.
					deletedBackups.Add(arrBackup(i).szBackupLabel, arrBackup(i).szBackupLabel)
				Else
					writeBackupRecord(arrBackup(i))
				End If
			Next i
			objwriter.Close()
			If deletedBackups.Count > 0 Then
				DeleteTasksForDeletedBackups(szTaskFileName, deletedBackups)
			End If
			convertbackupfile = True
		Catch ex As Exception
			convertbackupfile = False
		
		End Try
	End Function

	Function readbackup() As structBackupInfo
		Dim retbackup As structBackupInfo
		retbackup = New structBackupInfo
		Try
			' A label carried over from the previous record is used instead of reading a new line.
			If previousstring = "" Then retbackup.szBackupLabel = objreader.ReadLine Else retbackup.szBackupLabel = previousstring
			retbackup.szProfileName = objreader.ReadLine
			retbackup.szDescription = objreader.ReadLine
			retbackup.szDate = objreader.ReadLine
			retbackup.bRemoteBackup = CBool(objreader.ReadLine)
			retbackup.szDestination = objreader.ReadLine
			retbackup.bCompressed = CBool(objreader.ReadLine)
			retbackup.szStatus = objreader.ReadLine
			retbackup.bFolder = CBool(objreader.ReadLine)
			
			If retbackup.bFolder Then
				retbackup.infoFiles.iNoOfFiles = Convert.ToInt32(objreader.ReadLine)
				retbackup.infoFiles.arLstFileNames = New ArrayList

				Dim i As Integer
				For i = 0 To retbackup.infoFiles.iNoOfFiles - 1
					retbackup.infoFiles.arLstFileNames.Add(objreader.ReadLine)
				Next i
			End If
			
			' The carried-over label is cleared here so it is not used twice.
			previousstring = ""
			Dim nextLine As String
			nextLine = objreader.ReadLine
			'read the overwrite flag
			Try
				' Older records have no overwrite flag line, so the line read here can be the next
				' record's label. For example, "Nightly" does not convert to Boolean, so the flag
				' becomes False and "Nightly" is kept as the next label.
				retbackup.overwriteflag = CBool(nextLine)

			Catch ex As Exception
				retbackup.overwriteflag = False
				previousstring = nextLine
			End Try
		Catch ex As Exception
		
		End Try
		
		readbackup = retbackup
	End Function

	Function writeBackupRecord(ByVal structBackup As structBackupInfo) As Boolean
		System.IO.TextWriter.Synchronized(objwriter)
		objwriter.WriteLine(structBackup.szBackupLabel)
		objwriter.WriteLine(structBackup.szProfileName)
		objwriter.WriteLine(structBackup.szDescription)
		objwriter.WriteLine(structBackup.szDate)
		objwriter.WriteLine(structBackup.bRemoteBackup.ToString)
		objwriter.WriteLine(structBackup.szDestination)
		objwriter.WriteLine(structBackup.bCompressed)
		objwriter.WriteLine(structBackup.szStatus)
		objwriter.WriteLine(structBackup.bFolder.ToString)
		'added the following line
		If structBackup.bFolder Then
			objwriter.WriteLine(structBackup.infoFiles.iNoOfFiles.ToString)

			Dim i As Integer

			For i = 0 To structBackup.infoFiles.iNoOfFiles - 1
				objwriter.WriteLine(structBackup.infoFiles.arLstFileNames.Item(i))
			Next i
		End If
		' The flag is always written last, so every rewritten record carries the flag line.
		objwriter.WriteLine(structBackup.overwriteflag)

	End Function
	
	'appended function
	Private Function DeleteTasksForDeletedBackups(ByVal szFileName As String, ByVal deletebackups As Hashtable)
		Dim objtasksreader As System.IO.StreamReader
		Dim objtasksWriter As System.IO.StreamWriter
		Try
			If System.IO.File.Exists(szFileName) = False Then
				Exit Function
			End If
			Dim szRecords() As String
			Dim szCurrent() As String

			Dim bDeleted As Boolean
			objtasksreader = New System.IO.StreamReader(szFileName)
			ReDim szRecords(1)
			bDeleted = False
			Dim i As Integer
			i = 1
			' The first line decrypts to the task count. A count of zero or less leaves the file
			' untouched.
			szRecords(0) = CryptString(objtasksreader.ReadLine(), False)
			Dim icount As Integer
			icount = Convert.ToInt32(szRecords(0))
			If icount <= 0 Then
				objtasksreader.Close()
				Exit Function
			End If

			Do While objtasksreader.Peek <> -1
				' As with the backup array, one spare slot stays at the end, so the record loop
				' below stops at UBound - 1.
				ReDim Preserve szRecords(i + 1)
				i = i + 1
				szRecords(i - 1) = CryptString(objtasksreader.ReadLine(), False)
			Loop
			objtasksreader.Close()

			Dim iNoOfTasks As Integer
			iNoOfTasks = Convert.ToInt32(szRecords(0))
			Dim iNoOfUpdatedTasks As Integer
			iNoOfUpdatedTasks = 1
			Dim szUpdatedRecords() As String
		
			For i = 1 To UBound(szRecords) - 1
				szCurrent = Split(szRecords(i), "?")
				' Field 1 is looked up among the dropped labels with the Hashtable's default
				' case-sensitive comparison.
				If Not deletebackups.ContainsKey(szCurrent(1)) Then
					Dim szNewRecord As String
					szNewRecord = ""
					' Kept tasks are renumbered from 1. For example, if task 2 of 3 is dropped,
					' tasks 1 and 3 become 1 and 2.
					szNewRecord = Convert.ToString(iNoOfUpdatedTasks) & "?"
					Dim j As Integer
					For j = 1 To UBound(szCurrent) - 1
						szNewRecord = szNewRecord & szCurrent(j) & "?"
					Next j
					' After the loop j equals UBound(szCurrent), so the last field is added
					' without a trailing separator.
					szNewRecord = szNewRecord & szCurrent(j)
					If szUpdatedRecords Is Nothing Then
						ReDim szUpdatedRecords(0)
					Else
						ReDim Preserve szUpdatedRecords(szUpdatedRecords.Length)
					End If
					szUpdatedRecords(szUpdatedRecords.Length - 1) = szNewRecord
					iNoOfUpdatedTasks = iNoOfUpdatedTasks + 1
				End If
			Next i

			If szUpdatedRecords Is Nothing Then
				szUpdatedRecords = New String() {}
			End If
			objtasksWriter = New System.IO.StreamWriter(szFileName)
			' The count line matches the kept records. When none are kept, the count is 0 and the
			' loop below does not run, because UBound of an empty array is -1.
			objtasksWriter.WriteLine(CryptString(Convert.ToInt16(szUpdatedRecords.Length), True))
			For i = 0 To UBound(szUpdatedRecords)
				objtasksWriter.WriteLine(CryptString(szUpdatedRecords(i), True))
			Next i

			objtasksWriter.Close()
		Catch ex As Exception
			If Not objtasksreader Is Nothing Then objtasksreader.Close()
			If Not objtasksWriter Is Nothing Then objtasksWriter.Close()
		End Try
	End Function
	
End Class
