' Keeps a list of file-type associations in a text file named by g_sFileAssocFileName, and offers
' adding, changing, deleting, looking up and listing them. The first line of the file holds the
' record count. Each following line is one record of seven '?'-separated fields: 1-based position,
' name, comma-separated patterns such as *.jpeg, enabled flag 1 or 0, transfer type, priority and
' Unix permissions. Every line goes through CryptString with True when it is written and with
' False when it is read, so plain text exists only in memory. The editing and lookup routines,
' apart from GetAssociationNameList, first call CheckAssociationFileForChange, which creates or
' repairs the file. Every routine that changes the file reads all of its lines, reopens it with
' FileMode.Create and writes the header and the lines back, keeping each record's number equal to
' its line position.
Imports System.IO
Imports System.Threading

Namespace AutoFTPManager
Module modFileAssoc
    ''' <summary>
    ''' Path of the association file, which every routine here opens by this name. It must hold a
    ''' usable path before any of them is called.
    ''' </summary>
    Public g_sFileAssocFileName As String
    Public g_iAssocRecNumber As Integer
    ''' <summary>
    ''' Permission value 0. SetDefaultAssociations writes 0 as the permission field of each default
    ''' record.
    ''' </summary>
    Public Const UNIX_DEFAULT As Short = 0
    ''' <summary>
    ''' Shared lock taken by AddFileAssoc, DeleteFileAssoc, ModifyFileAssoc and
    ''' CheckAssociationFileForChange around their read-and-rewrite of the file, so that two of
    ''' these rebuilds cannot interleave.
    ''' </summary>
    Private ReadOnly m_oAssocLock As New Object

    ''' <summary>
    ''' One stored record as callers edit it. m_bEnabled is written as 1 or 0, and the numeric
    ''' fields are written with Str and read back with Val. The name and the patterns must not
    ''' contain '?', because that character separates fields, and CheckAssociationFileForChange
    ''' removes any line that does not split into exactly seven fields.
    ''' </summary>
    Public Structure udtFileAssoc
        Public m_sAssocName As String
        ''' <summary>
        ''' Comma-separated patterns such as *.jpeg,*.gif. GetAssocInfo drops the first two
        ''' characters of each pattern before comparing, and GetAssociationList puts only a single
        ''' pattern here for each entry it returns.
        ''' </summary>
        Public m_sExtensions As String
        Public m_bEnabled As Boolean
        Public m_iTransferType As FTPTransferType
        Public m_iPriority As TransferPriorities
        Public m_iUnixPermissions As Short
    End Structure

    ''' <summary>
    ''' Lookup result from GetAssocInfo: the settings of the first record whose pattern matches,
    ''' held as Short values parsed with Val.
    ''' </summary>
    Public Structure udtFileAssocInfo
        Public m_bEnabled As Boolean
        Public m_iTransferType As Short
        Public m_iPriority As Short
        Public m_iUnixPermissions As Short
    End Structure

    ''' <summary>
    ''' Appends a record numbered one past the current count and returns True, or returns False
    ''' after an error reported through frmSendError. It ignores the result of
    ''' CheckAssociationFileForChange: appending needs no position from the caller, so a repaired
    ''' file is still extended correctly. Example: with header 3 and an enabled record Docs for
    ''' *.txt with type 0, priority 1 and permissions 0, the file becomes header 4 followed by the
    ''' old lines and then 4?Docs?*.txt?1?0?1?0.
    ''' </summary>
    Public Function AddFileAssoc(ByRef FileAssocRec As udtFileAssoc) As Boolean
        Dim iFileNumber As Integer
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim sAssocFileData() As String
        Dim iRecNumber As Integer
        Dim iLoop As Integer

        Try
            iRecNumber = 0
            ' Repairs or creates the file first, so that the count read below matches the lines
            ' that follow it.
            CheckAssociationFileForChange()
            Monitor.Enter(m_oAssocLock)
            iFileNumber = FreeFile()
            bFileOpened = False
            ' Opening blocks until it succeeds. An IOException, such as one raised while the file
            ' is held open elsewhere, just retries at once, while any other exception leaves the
            ' loop for the outer handler.
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            ' The first decoded line is the record count. Val reads its leading number and gives 0
            ' for text that has none.
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(sBuffer)
            ' The array only needs room for iRecNumber lines. When the count is 0 the copy loop
            ' below does not run, so the array's size does not matter.
            If iRecNumber <> 0 Then
                ReDim sAssocFileData(iRecNumber)
            Else
                ReDim sAssocFileData(iFileNumber)
            End If
            For iLoop = 0 To (iRecNumber - 1)
                sAssocFileData(iLoop) = CryptString(AssocAsyncFile.ReadLine, False)
            Next
            ' The file is closed before it is reopened with FileMode.Create, which truncates it,
            ' so every line must already be held in memory.
            AssocAsyncFile.Close()

            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop

            ' Str puts a leading space before a non-negative number, so Trim is needed. The header
            ' written here is the old count plus one.
            AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecNumber + 1)), True))
            For iLoop = 0 To (iRecNumber - 1)
                AssocAsyncFile.PrintLine(CryptString(sAssocFileData(iLoop), True))
            Next
            ' Enabled is stored as the digit 1 or 0 in the fourth field, and the two branches
            ' differ only there.
            If FileAssocRec.m_bEnabled = True Then
                sBuffer = Trim(Str(iRecNumber + 1)) & "?" & FileAssocRec.m_sAssocName & "?" & FileAssocRec.m_sExtensions & _
                                   "?1?" & Trim(Str(FileAssocRec.m_iTransferType)) & "?" & Trim(Str(FileAssocRec.m_iPriority)) & _
                                   "?" & Trim(Str(FileAssocRec.m_iUnixPermissions))

            Else
                sBuffer = Trim(Str(iRecNumber + 1)) & "?" & FileAssocRec.m_sAssocName & "?" & FileAssocRec.m_sExtensions & _
                                   "?0?" & Trim(Str(FileAssocRec.m_iTransferType)) & "?" & Trim(Str(FileAssocRec.m_iPriority)) & _
                                   "?" & Trim(Str(FileAssocRec.m_iUnixPermissions))
            End If
            ' Writing the new line last puts it at the position that its number states.
            AssocAsyncFile.PrintLine(CryptString(sBuffer, True))
            AssocAsyncFile.Close()
            Monitor.Exit(m_oAssocLock)
            AddFileAssoc = True

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "AddFileAssoc"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Removes the record at 1-based position iFileAssocNumber and renumbers the records after it,
    ''' so that numbers stay equal to line positions. Returns True after the rewrite. Returns False
    ''' without writing when CheckAssociationFileForChange has just created or repaired the file,
    ''' because the position the caller holds may now point at a different record. Also returns
    ''' False after a reported error.
    ''' </summary>
    Public Function DeleteFileAssoc(ByVal iFileAssocNumber As Integer) As Boolean
        Dim iFileNumber As Integer
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim sAssocFileData() As String
        Dim iRecNumber As Integer
        Dim iCurRecord As Integer
        Dim sTmpArray() As String
        Dim iTmpCount As Integer

        Try
            iRecNumber = 0
            If CheckAssociationFileForChange() = True Then
                DeleteFileAssoc = False
                Exit Function
            End If
            Monitor.Enter(m_oAssocLock)
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(sBuffer)
            ' Here the array holds exactly iRecNumber lines, at indexes 0 to iRecNumber - 1. With
            ' a count of 0 it stays Nothing.
            If iRecNumber <> 0 Then
                ReDim sAssocFileData(iRecNumber - 1)
            End If
            For iCurRecord = 0 To (iRecNumber - 1)
                sAssocFileData(iCurRecord) = CryptString(AssocAsyncFile.ReadLine, False)
            Next
            AssocAsyncFile.Close()

            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            ' The new header is one less than the old count.
            AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecNumber - 1)), True))
            ' Index iCurRecord holds record iCurRecord + 1, so indexes 0 to iFileAssocNumber - 2
            ' are the records before the deleted one. Index iFileAssocNumber - 1, which holds the
            ' deleted record, is written by neither loop.
            For iCurRecord = 0 To (iFileAssocNumber - 2)
                AssocAsyncFile.PrintLine(CryptString(sAssocFileData(iCurRecord), True))
            Next

            ' Each later record moves up one line, and its old index equals its new 1-based
            ' number, so its first field is replaced by iCurRecord and the rest is rejoined with
            ' '?'. Example: with 4 records and position 2 removed, the header becomes 3, record 1
            ' is copied unchanged, and old records 3 and 4 are written as numbers 2 and 3.
            For iCurRecord = iFileAssocNumber To (iRecNumber - 1)
                sTmpArray = Split(sAssocFileData(iCurRecord), "?")
                sAssocFileData(iCurRecord) = Trim(Str(iCurRecord))
                ' Starting at field 1 drops the old number, and the other six fields are copied
                ' unchanged.
                For iTmpCount = LBound(sTmpArray) + 1 To UBound(sTmpArray)
                    sAssocFileData(iCurRecord) = sAssocFileData(iCurRecord) & "?" & sTmpArray(iTmpCount)
                Next
                AssocAsyncFile.PrintLine(CryptString(sAssocFileData(iCurRecord), True))
            Next
            AssocAsyncFile.Close()
            Monitor.Exit(m_oAssocLock)

            DeleteFileAssoc = True

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "DeleteFileAssoc"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns the record at 1-based position iFileAssocRecNumber by reading lines up to that
    ''' position and splitting the last line read on '?'. The number stored in field 0 is not used,
    ''' because the record's position in the file decides which one is returned. The position must
    ''' lie between 1 and the header count. An empty record is returned when
    ''' CheckAssociationFileForChange has just repaired the file, and also after a reported error.
    ''' </summary>
    Public Function GetFileAssoc(ByVal iFileAssocRecNumber As Integer) As udtFileAssoc
        Dim iFileNumber As Integer
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim iTotalRecords As Integer
        Dim iLoop As Integer
        Dim FileAssocRec As udtFileAssoc
        Dim sTmpArray() As String

        Try
            If CheckAssociationFileForChange() = True Then
                GetFileAssoc = FileAssocRec
                Exit Function
            End If
            Monitor.Enter(AssocAsyncFile)
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iTotalRecords = Val(sBuffer)
            ' After this loop, sBuffer holds the decoded line of the requested record.
            For iLoop = 0 To (iFileAssocRecNumber - 1)
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            Next
            AssocAsyncFile.Close()
            sTmpArray = Split(sBuffer, "?")
            FileAssocRec.m_sAssocName = sTmpArray(1)
            FileAssocRec.m_sExtensions = sTmpArray(2)
            ' Only the exact text 1 counts as enabled here, whereas GetAssocInfo treats any
            ' non-zero value as enabled.
            If sTmpArray(3) = "1" Then
                FileAssocRec.m_bEnabled = True
            Else
                FileAssocRec.m_bEnabled = False
            End If
            ' Val returns a Double, which is narrowed into the enumeration and Short fields.
            FileAssocRec.m_iTransferType = Val(sTmpArray(4))
            FileAssocRec.m_iPriority = Val(sTmpArray(5))
            FileAssocRec.m_iUnixPermissions = Val(sTmpArray(6))

            GetFileAssoc = FileAssocRec

            Monitor.Exit(AssocAsyncFile)

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "GetFileAssoc"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    Public Function ModifyFileAssoc(ByVal iAssocRecNumber As Integer, ByVal FileAssocRec As udtFileAssoc) As Boolean
        Dim iFileNumber As Integer
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim sAssocFileData() As String
        Dim iRecNumber As Integer
        Dim iLoop As Integer
        Dim sTmpArray() As String
        Dim iTmpCount As Integer

        Try
            iRecNumber = 0
            If CheckAssociationFileForChange() = True Then
                ModifyFileAssoc = False
                Exit Function
            End If

            Monitor.Enter(m_oAssocLock)
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(sBuffer)

            If iRecNumber <> 0 Then
                ReDim sAssocFileData(iRecNumber)
            Else
                ReDim sAssocFileData(iFileNumber)
            End If
            For iLoop = 0 To (iRecNumber - 1)
                sAssocFileData(iLoop) = CryptString(AssocAsyncFile.ReadLine, False)
            Next
            AssocAsyncFile.Close()

            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecNumber)), True))
            ' Indexes 0 to iAssocRecNumber - 2 are the records that come before the target.
            For iLoop = 0 To (iAssocRecNumber - 2)
                AssocAsyncFile.PrintLine(CryptString(sAssocFileData(iLoop), True))
            Next

            If FileAssocRec.m_bEnabled = True Then
                sBuffer = Trim(Str(iAssocRecNumber)) & "?" & FileAssocRec.m_sAssocName & "?" & FileAssocRec.m_sExtensions & _
                                                       "?1?" & Trim(Str(FileAssocRec.m_iTransferType)) & "?" & Trim(Str(FileAssocRec.m_iPriority)) & _
                                                       "?" & Trim(Str(FileAssocRec.m_iUnixPermissions))
            Else
                sBuffer = Trim(Str(iAssocRecNumber)) & "?" & FileAssocRec.m_sAssocName & "?" & FileAssocRec.m_sExtensions & _
                                                       "?0?" & Trim(Str(FileAssocRec.m_iTransferType)) & "?" & Trim(Str(FileAssocRec.m_iPriority)) & _
                                                       "?" & Trim(Str(FileAssocRec.m_iUnixPermissions))
            End If

            AssocAsyncFile.PrintLine(CryptString(sBuffer, True))
            ' Starting at index iAssocRecNumber skips index iAssocRecNumber - 1, which is the old
            ' copy of the replaced record.
            For iLoop = iAssocRecNumber To (iRecNumber - 1)
                AssocAsyncFile.PrintLine(CryptString(sAssocFileData(iLoop), True))
            Next
            AssocAsyncFile.Close()
            Monitor.Exit(m_oAssocLock)

            ModifyFileAssoc = True

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "ModifyFileAssoc"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Finds the settings for a file extension by scanning the records in file order and returning
    ''' the first one whose pattern list contains it. Each pattern loses its first two characters
    ''' before the comparison, so *.jpeg matches the argument jpeg, and the argument must be passed
    ''' without a leading dot. A disabled record still matches, with m_bEnabled False, and it hides
    ''' any later record for the same extension. With no match, when the file has just been
    ''' repaired, or after an error, the result has m_bEnabled False and every setting 0.
    ''' </summary>
    Public Function GetAssocInfo(ByVal sExtension As String) As udtFileAssocInfo
        Dim iFileNumber As Integer
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim iRecNumber As Integer
        Dim iLoop As Integer
        Dim iLoop2 As Integer
        Dim sTmpExtensions() As String
        Dim sTmpExt() As String
        Dim FileAssocInfo As udtFileAssocInfo

        Try
            iRecNumber = 0
            If CheckAssociationFileForChange() = True Then
                GetAssocInfo = FileAssocInfo
                Exit Function
            End If
            Monitor.Enter(AssocAsyncFile)
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    iFileNumber = FreeFile()
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(sBuffer)
            For iLoop = 0 To (iRecNumber - 1)
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                sTmpExt = Split(sBuffer, "?")
                ' Field 2 holds the pattern list, which is split on commas.
                sTmpExtensions = Split(sTmpExt(2), ",")
                For iLoop2 = LBound(sTmpExtensions) To UBound(sTmpExtensions)
                    If Mid(sTmpExtensions(iLoop2), 3) = sExtension Then
                        ' Any non-zero value in the fourth field counts as enabled.
                        FileAssocInfo.m_bEnabled = Not (Val(sTmpExt(3)) = 0)
                        FileAssocInfo.m_iTransferType = Val(sTmpExt(4))
                        FileAssocInfo.m_iPriority = Val(sTmpExt(5))
                        FileAssocInfo.m_iUnixPermissions = Val(sTmpExt(6))
                        GetAssocInfo = FileAssocInfo
                        ' Exit Function skips the Close further down, so the file is closed and
                        ' the lock released here.
                        AssocAsyncFile.Close()
                        Monitor.Exit(AssocAsyncFile)
                        Exit Function
                    End If
                Next
            Next
            AssocAsyncFile.Close()
            ' These values equal the structure's defaults.
            FileAssocInfo.m_bEnabled = False
            FileAssocInfo.m_iTransferType = 0
            FileAssocInfo.m_iPriority = 0
            FileAssocInfo.m_iUnixPermissions = 0

            Monitor.Exit(AssocAsyncFile)

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "GetAssocInfo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Checks the association file and rewrites it when it is missing, has a non-numeric header,
    ''' has a header that disagrees with the number of non-empty lines, holds lines without exactly
    ''' seven fields, or has record numbers out of sequence. Each stage reopens the file and works
    ''' on what the previous stage wrote, so the order matters. The header is made numeric before it
    ''' is compared with the line count, and bad lines are removed before the remaining ones are
    ''' renumbered. Returns True when the file was missing, when it began with an empty or absent
    ''' header, or when a stage changed its contents; the other routines treat True as a reason to
    ''' stop.
    ''' </summary>
    Public Function CheckAssociationFileForChange() As Boolean
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim sBuffer As String
        Dim bRecordDeleted As Boolean
        Dim iLoop As Integer
        Dim iRecFromFile As Integer
        Dim sAssocFileLines() As String
        Dim sTmpArray() As String
        Dim sTmpEnabled() As Integer
        Dim iCounter As Integer

        Try
            iRecFromFile = -1
            ' A missing file is created with the default records, and the stages below still run
            ' on it.
            If File.Exists(g_sFileAssocFileName) = False Then
                SetDefaultAssociations()
                CheckAssociationFileForChange = True
            End If
            Monitor.Enter(m_oAssocLock)

            bFileOpened = False
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            ' An empty file or an empty first line also sets the result to True.
            If AssocAsyncFile.EOF = False Then
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                If sBuffer = "" Then
                    SetDefaultAssociations()
                    CheckAssociationFileForChange = True
                End If
            Else
                AssocAsyncFile.Close()
                SetDefaultAssociations()
                CheckAssociationFileForChange = True
            End If
            AssocAsyncFile.Close()

            bFileOpened = False
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            ' A non-numeric first line is dropped, and the remaining lines are written back under
            ' a numeric header equal to their count plus one. The header check that follows then
            ' always finds a mismatch, corrects the count and sets the result to True.
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            If IsNumeric(sBuffer) = False Then
                iRecFromFile = 0
                Do While AssocAsyncFile.EOF() = False
                    If sAssocFileLines Is Nothing Then
                        ReDim sAssocFileLines(0)
                    Else
                        ReDim Preserve sAssocFileLines(sAssocFileLines.Length)
                    End If
                    sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                    sAssocFileLines(UBound(sAssocFileLines)) = sBuffer
                    iRecFromFile = iRecFromFile + 1
                Loop
                AssocAsyncFile.Close()

                bFileOpened = False
                Do While bFileOpened = False
                    Try
                        AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                        bFileOpened = True
                    Catch ioEx As IOException
                        bFileOpened = False
                    End Try
                Loop
                AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecFromFile + 1)), True))

                If sAssocFileLines IsNot Nothing Then
                    For iLoop = 0 To UBound(sAssocFileLines)
                        AssocAsyncFile.PrintLine(CryptString(sAssocFileLines(iLoop), True))
                    Next
                End If
            End If
            iRecFromFile = -1
            sAssocFileLines = Nothing
            AssocAsyncFile.Close()

            'test the header for wrong values if there are wrong values fix them.
            bFileOpened = False
            ' Blank lines are left out of both the count and the rewrite. Example: header 3
            ' followed by A, a blank line and B gives a rewritten file of header 2, A, B.
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecFromFile = Val(sBuffer)
            iLoop = 0
            Do While AssocAsyncFile.EOF() = False
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                If sBuffer <> "" Then
                    If sAssocFileLines Is Nothing Then
                        ReDim sAssocFileLines(0)
                    Else
                        ReDim Preserve sAssocFileLines(sAssocFileLines.Length)
                    End If
                    ' After the ReDim Preserve, iLoop equals the new upper bound, so this fills
                    ' the element just added.
                    sAssocFileLines(iLoop) = sBuffer
                    iLoop = iLoop + 1
                End If
            Loop
            AssocAsyncFile.Close()
            If iLoop <> iRecFromFile Then
                bFileOpened = False
                Do While bFileOpened = False
                    Try
                        AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                        bFileOpened = True
                    Catch ioEx As IOException
                        bFileOpened = False
                    End Try
                Loop
                AssocAsyncFile.PrintLine(CryptString(Trim(Str(iLoop)), True))
                If sAssocFileLines IsNot Nothing Then
                    For iLoop = 0 To UBound(sAssocFileLines)
                        AssocAsyncFile.PrintLine(CryptString(sAssocFileLines(iLoop), True))
                    Next
                End If
                AssocAsyncFile.Close()
                CheckAssociationFileForChange = True
            End If
            sAssocFileLines = Nothing

            'test all data lines to have 7 fields
            iRecFromFile = -1
            ' Lines that fail are recorded in sTmpEnabled by their index among the non-empty
            ' lines. The file is then rewritten without them, with the header lowered by their
            ' number. Example: header 3 where the second line splits into six fields gives header
            ' 2 followed by the first and third lines.
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecFromFile = Val(sBuffer)
            iLoop = 0
            Do While AssocAsyncFile.EOF() = False
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                If sBuffer <> "" Then
                    If sAssocFileLines Is Nothing Then
                        ReDim sAssocFileLines(0)
                    Else
                        ReDim Preserve sAssocFileLines(sAssocFileLines.Length)
                    End If
                    sAssocFileLines(iLoop) = sBuffer
                    ' Seven fields means exactly six '?' characters, so a name or pattern that
                    ' contains '?' causes its whole record to be dropped.
                    If sBuffer.Split(New Char() {"?"c}).Length <> 7 Then
                        If sTmpEnabled Is Nothing Then
                            ReDim sTmpEnabled(0)
                        Else
                            ReDim Preserve sTmpEnabled(sTmpEnabled.Length)
                        End If
                        sTmpEnabled(UBound(sTmpEnabled)) = iLoop
                        CheckAssociationFileForChange = True
                    End If
                    iLoop = iLoop + 1
                End If
            Loop
            AssocAsyncFile.Close()
            If sTmpEnabled IsNot Nothing Then
                bFileOpened = False
                Do While bFileOpened = False
                    Try
                        AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                        bFileOpened = True
                    Catch ioEx As IOException
                        bFileOpened = False
                    End Try
                Loop
                AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecFromFile - sTmpEnabled.Length)), True))
                For iLoop = 0 To UBound(sAssocFileLines)
                    bRecordDeleted = False
                    For iCounter = 0 To UBound(sTmpEnabled)
                        If iLoop = sTmpEnabled(iCounter) Then
                            bRecordDeleted = True
                            Exit For
                        End If
                    Next
                    If bRecordDeleted = False Then
                        AssocAsyncFile.PrintLine(CryptString(sAssocFileLines(iLoop), True))
                    End If
                Next
                AssocAsyncFile.Close()
            End If
            sTmpEnabled = Nothing
            sAssocFileLines = Nothing
            sTmpEnabled = Nothing
            sAssocFileLines = Nothing

            'test all data lines to have a sequential values at the begining
            bFileOpened = False
            ' Reads exactly the header's count of lines and writes them back, replacing the first
            ' field with the 1-based position wherever the two differ. Example: numbers 1, 3, 4
            ' become 1, 2, 3. The file is rewritten whenever the count is above 0, but the result
            ' turns True only when a number actually changed.
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecFromFile = Val(sBuffer)
            For iLoop = 1 To iRecFromFile
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                If sAssocFileLines Is Nothing Then
                    ReDim sAssocFileLines(0)
                Else
                    ReDim Preserve sAssocFileLines(sAssocFileLines.Length)
                End If
                sAssocFileLines(UBound(sAssocFileLines)) = sBuffer
            Next
            AssocAsyncFile.Close()
            If iRecFromFile > 0 Then
                bFileOpened = False
                Do While bFileOpened = False
                    Try
                        AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                        bFileOpened = True
                    Catch ioEx As IOException
                        bFileOpened = False
                    End Try
                Loop
                AssocAsyncFile.PrintLine(CryptString(Trim(Str(iRecFromFile)), True))
                For iLoop = 0 To UBound(sAssocFileLines)
                    sTmpArray = sAssocFileLines(iLoop).Split(New Char() {"?"c})
                    ' Val reads the stored number, so a line that starts with 2 is left alone at
                    ' index 1.
                    If Val(sTmpArray(0)) <> iLoop + 1 Then
                        sAssocFileLines(iLoop) = Trim(Str(iLoop + 1))
                        For iCounter = 1 To UBound(sTmpArray)
                            sAssocFileLines(iLoop) = sAssocFileLines(iLoop) & "?" & sTmpArray(iCounter)
                        Next
                        CheckAssociationFileForChange = True
                    End If
                    AssocAsyncFile.PrintLine(CryptString(sAssocFileLines(iLoop), True))
                Next
                AssocAsyncFile.Close()
            End If

            AssocAsyncFile.Close()

            Monitor.Exit(m_oAssocLock)

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(m_oAssocLock)
            ' An ObjectDisposedException ends the function quietly, without a report, and the
            ' result is whatever had been set before the error.
            If ex.GetType().Equals(GetType(System.ObjectDisposedException)) Then
                Exit Function
            End If

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "CheckAssociationFileForChange"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns one entry per extension pattern rather than one per record. Each record's pattern
    ''' list is split on commas, and every pattern gets a copy of the record's name, enabled flag,
    ''' transfer type, priority and permissions. Example: the three default records, with two
    ''' patterns each, give six entries, the first two both named Image files with patterns *.jpeg
    ''' and *.gif. Returns Nothing when CheckAssociationFileForChange has just repaired the file,
    ''' when the header count is 0, or after a reported error.
    ''' </summary>
    Public Function GetAssociationList() As udtFileAssoc()
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim iRecNumber As Integer
        Dim iCounter As Integer
        Dim FileAssocationLV As ListViewItem
        Dim iRecingFile As Integer
        Dim sBuffer As String
        Dim sTmpBuff() As String
        Dim oAssocList() As udtFileAssoc
        Dim iExtensions As Integer
        Dim iCounter2 As Integer

        Try
            FileAssocationLV = New ListViewItem
            If CheckAssociationFileForChange() = True Then
                GetAssociationList = Nothing
                Exit Function
            End If
            Monitor.Enter(AssocAsyncFile)
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(Trim(sBuffer))
            ' Reads exactly as many lines as the header states.
            For iCounter = 1 To iRecNumber
                iCounter2 = 0
                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                sTmpBuff = Split(sBuffer, "?")
                Dim oExtension() As Object = Split(sTmpBuff(2), ",")
                If oExtension IsNot Nothing Then
                    iCounter2 = UBound(oExtension)
                    For iExtensions = LBound(oExtension) To UBound(oExtension)
                        ' The array grows by one element per pattern, starting from a single
                        ' element.
                        If oAssocList Is Nothing Then
                            ReDim oAssocList(0)
                        Else
                            If oAssocList.Length = 0 Then
                                ReDim Preserve oAssocList(1)
                            Else
                                ReDim Preserve oAssocList(oAssocList.Length)
                            End If
                        End If
                        oAssocList(UBound(oAssocList)).m_sAssocName = sTmpBuff(1)
                        oAssocList(UBound(oAssocList)).m_sExtensions = oExtension(iExtensions)

                        ' Here a record counts as enabled only when Val of the fourth field equals
                        ' 1.
                        If Val(sTmpBuff(3)) = 1 Then
                            oAssocList(UBound(oAssocList)).m_bEnabled = True
                        Else
                            oAssocList(UBound(oAssocList)).m_bEnabled = False
                        End If
                        oAssocList(UBound(oAssocList)).m_iTransferType = Val(sTmpBuff(4))
                        oAssocList(UBound(oAssocList)).m_iPriority = Val(sTmpBuff(5))
                        oAssocList(UBound(oAssocList)).m_iUnixPermissions = Val(sTmpBuff(6))
                    Next
                End If
            Next
            AssocAsyncFile.Close()
            Monitor.Exit(AssocAsyncFile)
            GetAssociationList = oAssocList

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "GetAssociationList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns the name field of each record in file order, so index i holds the name of record i +
    ''' 1. Returns Nothing when the header count is 0 or after a reported error. It reads the file
    ''' directly, without calling CheckAssociationFileForChange, so it relies on the file already
    ''' holding a numeric header and lines with at least two fields.
    ''' </summary>
    Public Function GetAssociationNameList() As String()
        Dim AssocAsyncFile As New cAsyncFile
        Dim bFileOpened As Boolean
        Dim iRecNumber As Integer
        Dim iCounter As Integer
        Dim sBuffer As String
        Dim sTmpBuff() As String
        Dim sAssocListItems() As String

        Try
            Monitor.Enter(AssocAsyncFile)
            bFileOpened = False

            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Open)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop

            sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
            iRecNumber = Val(Trim(sBuffer))
            For iCounter = 1 To iRecNumber

                sBuffer = CryptString(AssocAsyncFile.ReadLine, False)
                sTmpBuff = Split(sBuffer, "?")

                If sAssocListItems Is Nothing Then
                    ReDim sAssocListItems(0)
                Else
                    ' Both branches grow the array by one, since the Length = 1 case gives the
                    ' same upper bound of 1 as the general case.
                    If sAssocListItems.Length = 1 Then
                        ReDim Preserve sAssocListItems(1)
                    Else
                        ReDim Preserve sAssocListItems(sAssocListItems.Length)
                    End If
                End If
                sAssocListItems(UBound(sAssocListItems)) = sTmpBuff(1)

            Next

            AssocAsyncFile.Close()
            Monitor.Exit(AssocAsyncFile)

            GetAssociationNameList = sAssocListItems

        Catch ThreadEx As Threading.ThreadAbortException
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

        Catch ex As Exception
            If AssocAsyncFile IsNot Nothing Then
                AssocAsyncFile.Close()
            End If
            Monitor.Exit(AssocAsyncFile)

            Dim fNewErr As New frmSendError
            With fNewErr
                .FormNameForBug = "modFileAssoc"
                .SubroutineNameForBug = "GetAssociationNameList"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fNewErr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Creates the file with three default records, but only when it does not exist; an existing
    ''' file, even an empty one, is left untouched. Each default record is disabled, has priority 1
    ''' and permissions 0, and carries two patterns. The web record has transfer type 1 and the
    ''' other two have type 0. It takes no lock and has no outer handler, so an exception other than
    ''' an IOException from opening goes to the caller.
    ''' </summary>
    Public Sub SetDefaultAssociations()
        Dim bFileOpened As Boolean
        Dim AssocAsyncFile As New cAsyncFile

        If File.Exists(g_sFileAssocFileName) = False Then
            bFileOpened = False
            Do While bFileOpened = False
                Try
                    AssocAsyncFile.Open(g_sFileAssocFileName, FileMode.Create)
                    bFileOpened = True
                Catch ioEx As IOException
                    bFileOpened = False
                End Try
            Loop
            ' Header 3 matches the three lines written below, whose numbers run from 1 to 3 and
            ' which each have seven fields, so the new file passes every stage of
            ' CheckAssociationFileForChange.
            AssocAsyncFile.PrintLine(CryptString("3", True))
            AssocAsyncFile.PrintLine(CryptString("1?Image files?*.jpeg,*.gif?0?0?1?0", True))
            AssocAsyncFile.PrintLine(CryptString("2?Web documents?*.aspx,*.html?0?1?1?0", True))
            AssocAsyncFile.PrintLine(CryptString("3?Video and audio files?*.wma,*.mpeg?0?0?1?0", True))
            AssocAsyncFile.Close()
        End If
    End Sub

End Module
End Namespace
