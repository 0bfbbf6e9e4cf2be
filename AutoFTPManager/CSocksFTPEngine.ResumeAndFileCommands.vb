' Resumes interrupted binary downloads and uploads over an FTP control connection, and wraps
' single commands that create, remove and change directories, rename and delete files, and close
' the connection. Most methods stop the keep-alive timer, mark the engine busy through
' bIsLastOpComplete and sLastop, send commands with SendCommand, test replies with IsFTPError, and
' call ResetVariables on both the success and the failure paths. Both transfer methods follow one
' sequence: find the size at each end, return early when the destination already holds as many
' bytes, send TYPE I, and open a data connection, trying passive first and falling back to an
' active PORT. They then send REST at the destination byte count, send RETR or STOR, pump the
' bytes, and read the final control reply. Server refusals become FtpException with the code
' vbObjectError + 512 + the numeric reply, so the caller can tell replies apart by number.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine

#Region "Module Level Variables"
#End Region ' Variable Declaration


#Region "Public Functions"
    ''' <summary>
    ''' Appends the missing tail of sRemoteFile to sLocalFile. It returns True when the local file
    ''' is already at least as long as the remote file, or when lTotByte reaches the remote size. It
    ''' returns False after a short transfer while the control socket is still connected. When
    ''' dtModificationDate is given and all three time-bias flags hold, that date minus
    ''' m_iTimeBiasMinutes becomes the local last-write time.
    ''' </summary>
    Public Function FileResumeDownLoad(ByVal sLocalFile As String, ByVal sRemoteFile As String, _
    Optional ByVal dtModificationDate As Date = dtNoModificationDate) As Boolean

        'Check for the last operation whether complete
        'IF STILL THERE IS SOME OPERATION - RAISE ERROR
        'else
        'Get the file size of the server file
        'Check for the file size
        'If file exists dont resume/download - return
        'Else Set the restart point and download the rest of the file
        Dim i As Short
        Dim lFileSize As Long
        Dim lByteAtDestination As Long
        Dim sFTPReturnCode As String
        Dim infoDest As FileInfo
        Dim lCount As Long
        Dim oFTPDirlist As New cFTPDirList
        Dim sGetFileTitle As String
        Dim sFolder As String
        Dim aVal As Object

        Dim bFileFound As Boolean
        Dim exFtp As FtpException

        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            ' A previous operation still marked incomplete makes this call refuse with
            ' E_INVALID_COMMAND_DURING_TRANSFER, after ResetVariables has cleared the engine
            ' state.
            If bIsLastOpComplete = False Then
                ResetVariables()
                Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            Else
                bIsLastOpComplete = False
                bSock5Complete = False
                sLastop = "Rdownload"
                lTotByte = 0
                bIsSockClosed = False
            End If

            sGetFileTitle = modUtilFuns.GetFileTitle(sRemoteFile, "/")
            sFolder = GetFolder(sRemoteFile, "/")
            ' The busy flags are lifted while the size lookups below run, and set busy again once
            ' the remote size is known.
            bIsLastOpComplete = True
            Try
                ' If the server refuses the size query, the parent folder is listed instead, and
                ' the file title is matched case-insensitively against the trimmed entry names. If
                ' no entry matches, the call raises E_REMOTE_FILE_NOT_FOUND and the original size
                ' error held in exFtp is not raised.
                lGlobalFileSize = GetFileSize(sRemoteFile)
            Catch ex As FtpException
                exFtp = ex
                oFTPDirlist = GetDirectoryListing(sFolder)
                bFileFound = False
                ' The listing is indexed from 1, and if several names match, the size of the last
                ' match is kept.
                For iVal As Short = 1 To oFTPDirlist.Count()
                    If UCase(sGetFileTitle) = UCase(Trim(oFTPDirlist.Item(iVal).m_sFileName)) Then
                        lGlobalFileSize = oFTPDirlist.Item(iVal).m_lSize

                        bFileFound = True
                    End If

                Next
                If bFileFound = False Then
                    Throw New FtpException(FTPErrors.E_REMOTE_FILE_NOT_FOUND, "Remote file not found")
                End If
            End Try

            bIsLastOpComplete = False
            bSock5Complete = False
            bIsSockClosed = False

            lFileSize = lGlobalFileSize
            sLastop = "Rdownload"
            ' FileLen needs the local file to exist, and its length is the resume offset. For
            ' example, a 10,000-byte remote file and a 4,096-byte local file give REST 4096, with
            ' 5,904 more bytes expected.
            lByteAtDestination = FileLen(sLocalFile)


            ' A local file that is equal in size or larger counts as finished and is left
            ' untouched, with no command sent on the control connection.
            If lByteAtDestination > lGlobalFileSize Or lByteAtDestination = lGlobalFileSize Then

                bIsLastOpComplete = True
                ResetVariables()
                Return True
            Else
                ' lTotByte starts at the bytes already present, and the completion test at the end
                ' compares it against lFileSize.
                lTotByte = lByteAtDestination
                sFTPReturnCode = SendCommand("TYPE I", True)

                'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    ' Val reads the leading digits of the reply, so a reply beginning "550"
                    ' produces vbObjectError + 512 + 550, cast to FTPErrors, with the server text
                    ' in sFTPError.
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
                Dim bPassive As Boolean = False
                ' Each pass tries passive mode while m_bActive is False. A PASV error, or an
                ' InitDataSocket result of 1, flips m_bActive so the next pass uses active mode.
                ' An active pass always ends the loop. m_bActive is not reset here, so later
                ' transfers also start in active mode.
                While bPassive = False
                    'This loop was introduced to retry passive mode when it fails
                    If m_bActive = False Then
                        sFTPReturnCode = SendCommand("PASV", True)
                        'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                        If IsFTPError(sFTPReturnCode) Then
                            m_bActive = Not m_bActive
                        Else
                            Dim iDataSocketResult As Short = InitDataSocket(sGlobalControl)
                            If iDataSocketResult = 1 Then
                                m_bActive = Not m_bActive
                            Else
                                bPassive = True
                            End If
                        End If
                    Else
                        bPassive = True
                        ' In active mode the engine advertises the address resolved from the local
                        ' host name and a free local port. The reply to the PORT command is not
                        ' checked.
                        Dim sIP As String = GetIPAddress(Dns.GetHostName())
                        Dim iTempPort As Integer = GetFreePort()
                        RaiseEvent eCtrlMsgArrival("Port number : " & Str(iTempPort) & vbNewLine)
                    ' The PORT command carries the port as two bytes, port = upper * 256 + lower.
                    ' "/" is floating division and the Integer assignment rounds to nearest, so
                    ' Int takes the whole part: for port 5000 the quotient 19.53 gives 19, with
                    ' 5000 Mod 256 = 136.
                    If (iTempPort / 256) >= 1 And iTempPort Mod 256 <> 0 Then
                        iPortUpper = Int(iTempPort / 256)
                    Else
                        iPortUpper = iTempPort / 256
                    End If
                    iPortLower = iTempPort Mod 256

                    SendCommand(GetPortString(sIP), True)
                        InitDataSocket(sGlobalControl)
                    End If
                End While
                ' The reply to REST is not checked. Only the RETR reply decides whether the
                ' transfer goes ahead.
                sFTPReturnCode = SendCommand("REST " & Trim(Str(lByteAtDestination)), True)

                'Send RETR Command for the SOCK5 and download the file

                'STORE THE FILE NAME IN A GLOBAL VARIABLE SCANFORFILE CAN USE IT
                sGlobalFileName = sRemoteFile
                sFTPReturnCode = SendCommand("RETR " & sRemoteFile, True)

                'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If

                ' Each Receive fills at most CONTROL_BYTE_ARRAY_SIZE bytes of this buffer.
                ReDim bytDataArrs(CONTROL_BYTE_ARRAY_SIZE - 1)
                ' FileMode.Append places the new bytes after the existing ones, so the file offset
                ' lines up with the REST position sent earlier.
                ResetHRAttribute(sLocalFile)
                oFileStream = File.Open(Trim(sLocalFile), FileMode.Append, FileAccess.Write)

                ' In active mode the server connects back. The connection is polled up to ten
                ' times, 55 ms apart with DoEvents in between, which is about 0.55 s, and the
                ' eleventh failed check throws.
                If m_bActive = True Then
                    'Accept the connection
                    Do While Not sckDataSock.Connected()
                        i = i + 1
                        If i > 10 Then
                            Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, "Can't open data connection")
                        End If
                        System.Threading.Thread.Sleep(55)
                        Application.DoEvents()
                    Loop
                End If
                lBytesForSpeed = 0
                lCount = 0
                iTimediffPrev = 0
                enterCount = 0
                dtPrevious = Now
                sGlobalFileName = sRemoteFile
                ' Receive returns 0 once the server closes the data connection. That zero count is
                ' still written and passed to RaiseSpeedEvent before the loop exits. Only lCount
                ' bytes of the buffer are written on each pass.
                While True
                    Array.Clear(bytDataArrs, 0, bytDataArrs.Length)
                    lCount = sckDataSock.Receive(bytDataArrs, bytDataArrs.Length, 0)
                    oFileStream.Write(bytDataArrs, 0, CInt(lCount))
                    RaiseSpeedEvent(lCount, True)
                    If lCount <= 0 Then
                        'Once you are done with the data sock you can close the same
                        sckDataSock.Close()
                        Exit While
                    End If
                End While
                Debug.WriteLine("Total Time -  " & DateDiff(DateInterval.Second, dtPrevious, Now) & "File--->" & sLocalFile)
                ' After the data connection ends, the server's transfer result is read from the
                ' control connection. An error reply raises an exception before the stream is
                ' closed on this path.
                sFTPReturnCode = GetReply()
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
                oFileStream.Close()
                Dim datModifiedDate As DateTime
                infoDest = New FileInfo(sLocalFile)
                ' The timestamp is applied only after the stream is closed, so the append writes
                ' cannot overwrite the last-write time that was set.
                If (m_bChangeModificationTimeAfterUpload And m_bIsRemoteModificationTimeSupported And m_bTimeBiasSucceded) And Not Date.Equals(dtModificationDate, dtNoModificationDate) Then
                    datModifiedDate = dtModificationDate.AddMinutes(-m_iTimeBiasMinutes)
                    infoDest.LastWriteTime = datModifiedDate
                End If

                ' A shorter result returns False so the caller can resume again. If the control
                ' socket has dropped as well, the call raises E_CONTROL_CONNECTION_CLOSED instead.
                If lFileSize > lTotByte Then
                    'Means the file is not download completely
                    If (Not oFileStream Is Nothing) Then
                        oFileStream.Close()
                    End If
                    ResetVariables()
                    If sckControlSock.Connected = False Then
                        Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
                    End If
                    Return False
                Else
                    If (Not oFileStream Is Nothing) Then
                        oFileStream.Close()
                    End If
                    ResetVariables()
                    Return True
                End If
            End If
        Catch ex As System.Exception
            'Error Handler - set off __error by the upperclassFTPCoordinator
            ResetVariables()
            ' An FtpException, matched by exact type, is rethrown unchanged. The socket
            ' buffer-space message is mapped to code -1. SocketException and the I/O errors
            ' recognised by IsIOException become E_UNKNOWN_ERROR. A ThreadAbortException returns
            ' False.
            If ex.GetType().Equals(GetType(FtpException)) Or ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(CType(-1, FTPErrors), ex.Message)
                End If
                'Doing this for FTPCoordinator to handle
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf IsIOException(ex) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                ' Any other exception is rewrapped as a plain Exception that keeps only the
                ' message.
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Sends MKD with the name as given. It returns True on success and raises
    ''' E_DIR_CREATION_FAILED with the server text otherwise.
    ''' </summary>
    Public Function CreateFTPDirectory(ByVal sDirName As String) As Boolean
        Dim sFTPReturnCode As String
        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Mkd"
            sFTPReturnCode = SendCommand("MKD " & sDirName, True)
            If Not IsFTPError(sFTPReturnCode) Then
                ResetVariables()
                CreateFTPDirectory = True
            Else
                ResetVariables()
                Throw New FtpException(FTPErrors.E_DIR_CREATION_FAILED, sFTPError)
            End If
            ' This line is reached only on success, because the failure branch leaves through the
            ' throw.
            bIsLastOpComplete = True
        Catch ex As System.Exception
            'Error Handler - set off __error by the upperclassFTPCoordinator
            ResetVariables()
            ' An FtpException is raised again here with a code rebuilt from the last reply number,
            ' so E_DIR_CREATION_FAILED becomes vbObjectError + 512 + that number, while the
            ' message is kept.
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), ex.Message)
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Sends the bytes of sSourceFile beyond what the server already holds for sDestFile. It
    ''' returns True when the server copy is already at least as long, or when lTotByte reaches the
    ''' local size. It returns False after a short transfer.
    ''' </summary>
    Public Function FileResumeUpLoad(ByVal sSourceFile As String, ByVal sDestFile As String) As Boolean
        Dim iTryCount As Short
        Dim lByteAtDestination As Long
        Dim lFileSize As Long
        Dim i As Short
        Dim lCount As Long
        Dim sFTPReturnCode As String

        Dim oFTPDirlist As New cFTPDirList
        Dim fileSrc As New FileInfo(sSourceFile)
        Dim sGetFileTitle As String
        Dim sFolder As String
        Dim aVal As Object

        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            If bIsLastOpComplete = False Then
                ResetVariables()
                Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            Else
                bIsLastOpComplete = False
                bSock5Complete = False
                sLastop = "Rupload"
                bIsSockClosed = False

            End If

            sGetFileTitle = modUtilFuns.GetFileTitle(sDestFile, "/")
            sFolder = GetFolder(sDestFile, "/")

            bIsLastOpComplete = True
            Try

                ' Any failure of the size query counts as 0 bytes at the destination, so the
                ' upload starts from the beginning with REST 0.
                lByteAtDestination = GetFileSize(sDestFile)
            Catch ex As System.Exception
                lByteAtDestination = 0

            End Try

            ' The local length is the target size. For example, 10,000 local bytes against 4,096
            ' on the server means the last 5,904 bytes are sent.
            lGlobalFileSize = FileLen(sSourceFile)
            lFileSize = lGlobalFileSize

            ' A server copy that is equal in size or larger is treated as complete, and nothing is
            ' sent.
            If lByteAtDestination > lGlobalFileSize Or lByteAtDestination = lGlobalFileSize Then
                bIsLastOpComplete = True
                ResetVariables()
                Return True
            Else
                lTotByte = lByteAtDestination
                sLastop = "Rupload"
                sFTPReturnCode = SendCommand("TYPE I", True)
                
                'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
                ' ALLO announces the full file size. A 452 reply raises "452 quota exceeded",
                ' other non-5xx errors raise their coded reply, and a 5xx reply is passed over so
                ' the upload continues.
                sFTPReturnCode = SendCommand("ALLO " & Trim(Str(lGlobalFileSize)), True)
                'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    If Not sFTPReturnCode.StartsWith("5") Then
                        If Val(sFTPReturnCode) = 452 Then
                            'Insufficient space on the server.
                            Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, "452 quota exceeded")
                        Else
                            Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                        End If
                    End If
                End If
                ' An empty reply to ALLO stops the upload with a space warning.
                If sFTPReturnCode.Trim = "" Then
                    Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, "Enough space may not be available on server")
                End If
                Dim bPassive As Boolean = False
                While bPassive = False
                    'This loop was introduced to retry passive mode when it fails
                    If m_bActive = False Then
                        sFTPReturnCode = SendCommand("PASV", True)
                        'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                        If IsFTPError(sFTPReturnCode) Then
                            m_bActive = Not m_bActive
                        Else
                            Dim sTemp As String = sGlobalControl
                            Dim iDataSocketResult As Short = InitDataSocket(sTemp)
                            If iDataSocketResult = 1 Then
                                m_bActive = Not m_bActive
                            Else
                                bPassive = True
                            End If
                        End If
                    Else
                        bPassive = True
                        Dim sIP As String = GetIPAddress(Dns.GetHostName())
                    Dim iTempPort As Integer = GetFreePort()
                    RaiseEvent eCtrlMsgArrival("Port number : " & Str(iTempPort) & vbNewLine)
                    If (iTempPort / 256) >= 1 And iTempPort Mod 256 <> 0 Then
                            iPortUpper = Int(iTempPort / 256)
                        Else
                            iPortUpper = iTempPort / 256
                        End If
                        iPortLower = iTempPort Mod 256
                        SendCommand(GetPortString(sIP), True)
                        InitDataSocket(sGlobalControl)
                    End If
                End While
                ' REST carries the server's byte count. Its reply is not checked, and the STOR
                ' reply is the one tested.
                sFTPReturnCode = SendCommand("REST " & lByteAtDestination.ToString.Trim, True)

                sFTPReturnCode = SendCommand("STOR " & sDestFile, True)
                'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
                ' The seek matches the REST offset, so the first byte sent is the first byte the
                ' server lacks.
                oFileStream = File.Open(sSourceFile, FileMode.Open, FileAccess.Read)

                oFileStream.Seek(lByteAtDestination, SeekOrigin.Begin)
                bIsFileOpened = True


                'Code to upload bytes from the seek point

                If m_bActive = True Then
                    Do While Not sckDataSock.Connected()
                        i = i + 1
                        If i > 10 Then
                            Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, "Can't open data connection")
                        End If
                        System.Threading.Thread.Sleep(55)
                        Application.DoEvents()
                    Loop

                End If
                'Code to upload bytes in the mean time

                sGlobalFileName = sDestFile
                dtPrevious = Now
                lBytesForSpeed = 0

                lCount = 0
                iTimediffPrev = 0
                enterCount = 0
                ' bytDataArrs is used at its current size, and its length caps each read. Read
                ' returns 0 at end of file, which ends the loop.
                lCount = oFileStream.Read(bytDataArrs, 0, bytDataArrs.Length)
                While lCount > 0
                    sckDataSock.Send(bytDataArrs, CInt(lCount), 0)
                    RaiseSpeedEvent(lCount, False)
                    lCount = oFileStream.Read(bytDataArrs, 0, bytDataArrs.Length)

                End While
                Debug.WriteLine("Total Time -  " & DateDiff(DateInterval.Second, dtPrevious, Now) & "File--->" & sDestFile)
                ' Closing the data socket marks the end of the file for the server. Only after
                ' that does GetReply read the transfer result.
                oFileStream.Close()
                sckDataSock.Close()
                sFTPReturnCode = GetReply
                If IsFTPError(sFTPReturnCode) Then
                    bIsLastOpComplete = True
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
                Dim datModifiedDate As DateTime
                ' MDTM carries the local last-write time plus m_iTimeBiasMinutes as 14 digits:
                ' year, month, day, hour, minute and second. Its reply is ignored, and this is the
                ' reverse of the subtraction used on download.
                If (m_bChangeModificationTimeAfterUpload And m_bIsRemoteModificationTimeSupported And m_bTimeBiasSucceded) Then
                    datModifiedDate = fileSrc.LastWriteTime.AddMinutes(m_iTimeBiasMinutes)
                    SendCommand("MDTM " & datModifiedDate.Year.ToString("0000").Trim & datModifiedDate.Month.ToString("00").Trim & datModifiedDate.Day.ToString("00").Trim & datModifiedDate.Hour.ToString("00").Trim & datModifiedDate.Minute.ToString("00").Trim & datModifiedDate.Second.ToString("00").Trim & " " & sDestFile, True)
                End If
                ' The shared size is cleared before the result is decided. lFileSize keeps the
                ' local copy used in the test below.
                lGlobalFileSize = 0

                ' The completion test and return values match the download path.
                If lFileSize > lTotByte Then
                    'Means the file is not uploaded completely
                    ResetVariables()
                    If sckControlSock.Connected = False Then
                        Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
                    End If
                    Return False
                Else
                    'This was moved from the CFTPCoordinator raising FTPEvent Complete Event
                    ResetVariables()
                    Return True
                End If
            End If
        Catch ex As System.Exception
            'Error Handler - set off __error by the upperclassFTPCoordinator
            ResetVariables()
            ' This error mapping is the same as in FileResumeDownLoad.
            If ex.GetType().Equals(GetType(FtpException)) Or ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                
                If ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(CType(-1, FTPErrors), ex.Message)
                End If
                'Doing this for FTPCoordinator to handle
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf IsIOException(ex) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Sends CDUP and, on success, reads the new remote directory, which it stores in
    ''' m_sCurrentDirectory and returns. A refused CDUP raises no exception, and the function then
    ''' returns Nothing.
    ''' </summary>
    Public Function SetFTPParentDirectory() As String
        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Cdup"
            Dim sFtpReturnCode As String
            sFtpReturnCode = SendCommand("CDUP", True)
            Dim sRemoteCurrentDir As String

            ' The directory cache changes only after a successful CDUP.
            If Not IsFTPError(sFtpReturnCode) Then
                sRemoteCurrentDir = GetRemoteCurrentDir()
                SetFTPParentDirectory = sRemoteCurrentDir
                m_sCurrentDirectory = sRemoteCurrentDir
                m_sCurrentDirectory.Replace("//", "/")
            End If

            ResetVariables()

        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            If ex.GetType().Equals(GetType(FtpException)) Or ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then

                If ex.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(CType(-1, FTPErrors), ex.Message)
                End If
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return Nothing
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the cached m_sCurrentDirectory without contacting the server. Each non-overlapping
    ''' "//" pair is collapsed, so "/a//b" becomes "/a/b".
    ''' </summary>
    Public Function GetFTPCurrentDirectory() As String
        Try
            InitializeBeforeStart()
            ResetVariables()
            Return m_sCurrentDirectory.Replace("//", "/")
        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex

            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return Nothing
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Renames with RNFR followed by RNTO. It returns True on success and raises the coded reply on
    ''' any other refusal.
    ''' </summary>
    Public Function FileRename(ByVal sOldName As String, ByVal sNewName As String) As Boolean
        Dim sFTPReturnCode As String

        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Rnfr"
            'Remodified the code as per Sections 20.6.2 and 20.6.3 of http://www.ietf.org/rfc/rfc959.txt
            sFTPReturnCode = SendCommand("RNFR " & sOldName, True)

            If IsFTPError(sFTPReturnCode) Then
                bIsLastOpComplete = True
                Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
            End If

            sFTPReturnCode = SendCommand("RNTO " & sNewName, True)
            'CHECK FOR ITS RESPONSE AND THEN CONTINUE 
            If IsFTPError(sFTPReturnCode) Then

                ' Only the exact reply text "550 name already exists", after lower-casing and
                ' trimming, triggers the overwrite path: delete the target, then rename again.
                ' Other wordings of the same condition fall to the throw below.
                If String.Compare(sFTPReturnCode.ToLower.Trim, "550 name already exists") = 0 Then
                    'Delete the target file

                    ResetVariables()

                    sFTPReturnCode = SendCommand("DELE " & sNewName, True)
                    'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                    If IsFTPError(sFTPReturnCode) Then
                        ResetVariables()
                        Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                    End If
                    ' RNFR must come directly before RNTO, so the DELE in between means the rename
                    ' has to start again from RNFR.
                    sFTPReturnCode = SendCommand("RNFR " & sOldName, True)
                    'CHECK FOR ITS RESPONSE AND THEN CONTINUE
                    If IsFTPError(sFTPReturnCode) Then
                        bIsLastOpComplete = True
                        Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                    End If
                    sFTPReturnCode = SendCommand("RNTO " & sNewName, True)
                    'CHECK FOR ITS RESPONSE AND THEN CONTINUE 
                    If IsFTPError(sFTPReturnCode) Then
                        bIsLastOpComplete = True
                        Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                    End If
                    ResetVariables()
                    Return True
                Else
                    ResetVariables()
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
            End If
            ResetVariables()
            Return True
        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Sends RMD with the path as given. If the server refuses and the path is not "/", the call
    ''' retries relative to the parent folder, as described below. It returns True on success.
    ''' </summary>
    Public Function RemoveFTPDirectory(ByVal sDirName As String) As Boolean
        Dim sFTPReturnCode As String
        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Rmd"
            sFTPReturnCode = SendCommand("RMD " & sDirName, True)
            If IsFTPError(sFTPReturnCode) = True Then
                ' The root cannot be split into a parent and a last segment, so a refused "/" is
                ' raised at once.
                If sDirName <> "/" Then
                    'Try changing the directory and check the relative path
                    Try
                        Dim strOldPath As String
                        Try
                            sFTPReturnCode = SendCommand("PWD", True)
                            ' The folder is taken from between the first and last double quotes of
                            ' the PWD reply. For example, 257 "/pub/data" is current directory
                            ' yields /pub/data.
                            strOldPath = sFTPReturnCode.Substring(sFTPReturnCode.IndexOf("""") + 1, sFTPReturnCode.LastIndexOf("""") - sFTPReturnCode.IndexOf("""") - 1)
                            'If the change suceeds the to be deleted directory is absolute - remove last by token
                            sFTPReturnCode = SendCommand("CWD " & sDirName.Substring(0, sDirName.LastIndexOf("/")), True)
                        Catch ex As System.Exception
                            ' A failed PWD, a failed parse, or a name without "/" is raised with
                            ' the code of the last reply received.
                            ResetVariables()
                            Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                        End Try
                        ' For "/a/b" this changes to "/a", removes "b" and then returns to the
                        ' saved folder; a refused RMD is raised once back there. A name without
                        ' "/" makes Substring throw, and that is raised as an FtpException.
                        sFTPReturnCode = SendCommand("RMD " & sDirName.Substring(sDirName.LastIndexOf("/") + 1), True)
                        ' The reply to the CWD back to the saved folder is not kept, so
                        ' sFTPReturnCode still holds the RMD reply for the test that follows.
                        SendCommand("CWD " & strOldPath, True)
                        If IsFTPError(sFTPReturnCode) Then Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                        ResetVariables()
                        Return True
                    Catch ex As System.Exception
                        ResetVariables()
                        ' Every failure inside the retry is raised again here with the code from
                        ' sFTPReturnCode. These handlers have no separate branch for I/O or
                        ' buffer-space errors.
                        Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                    End Try
                Else
                    ResetVariables()
                    Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
                End If
            Else
                ResetVariables()
                Return True
            End If

        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Stops the keep-alive timer and closes both sockets directly, without sending QUIT. It then
    ''' sets iResponse to the numeric value of sGlobalWaitFor, which is 0 when that value has no
    ''' leading digits.
    ''' </summary>
    Public Sub FTPDisconnect()
        Try
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            'DELETE CONTROL ARRAY
            sckControlSock.Close()
            sckDataSock.Close()
            ' CShort throws if the number in sGlobalWaitFor is outside the Short range, and that
            ' error falls to the generic handler.
            iResponse = CShort(Val(sGlobalWaitFor))
        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sends DELE with the name as given. It returns True on success and raises the coded reply
    ''' otherwise.
    ''' </summary>
    Public Function FileDelete(ByVal sFileName As String) As Boolean
        Dim sFTPReturnCode As String
        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Dele"
            sFTPReturnCode = SendCommand("DELE " & sFileName, True)
            If IsFTPError(sFTPReturnCode) = True Then
                ResetVariables()
                Throw New FtpException(CType(vbObjectError + 512 + Val(sFTPReturnCode), FTPErrors), sFTPError)
            Else
                ResetVariables()
                Return True
            End If

        Catch ex As System.Exception
            'Error Handler - __ERROR
            ResetVariables()
            ' As in the other single-command methods, FtpException is rethrown unchanged,
            ' SocketException becomes E_UNKNOWN_ERROR, and other errors keep only their message.
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType().Equals(GetType(ThreadAbortException)) Then
                Return False
            Else
                Throw New System.Exception(ex.Message)
            End If
        End Try
    End Function
#End Region 'Public Functions

End Class
End Namespace
