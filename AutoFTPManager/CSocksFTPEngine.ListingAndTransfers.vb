Imports System.Net.Sockets
Imports System.Net
Imports System.IO
Imports System.Text

Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine

#Region " Declarations "

    'lets define a byte array to read out the data with large enough buffer

    'the byte array for data throughput

    'to start download from server or not

    'the number of bytes that have thus far been transferred

    'when set the last operation is complete

    'contains the last error occured

    'when set the Socks V5 connection is complete

    'the timer object used to send noops occassionally

    ' end declarations

#End Region

#Region " Methods "

    ''' <summary>
    ''' This function retrieves the directory listing of all files within the remote directory
    ''' </summary>
    ''' <param name="sRemoteDirectory">A String object containing the remote directory.  This parameter is optional
    ''' in the event it is not specified, the function will retrieve the directory listing of the "current directory".</param>
    ''' <returns>A cFTPDirList object containing the list of all files within the specified directory.</returns>
    ''' <remarks>The DIR command sent to the server varies from system to system.  IF you
    ''' are running a VMS FTP server, the format of the dir commands fashion 
    ''' "DIR/SIZEDISK:PROT:DEV directory:filename.*".  Support of foreign dir listings may be added in the future.</remarks>
    Public Function GetDirectoryListing(Optional ByVal sRemoteDirectory As String = "") As cFTPDirList

        Dim i As Integer
        Dim iPortNumber As Integer
        Dim sLocalHostname As String
        Dim sCurStatus As String
        Dim objFTPDirList As New cFTPDirList

        Try

            ' bIsLastOpComplete is checked after the timer stops, so a refused call still leaves
            ' the keep-alive timer off until ResetVariables runs.
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            If bIsLastOpComplete = False Then
                ResetVariables()
                Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            End If
            bIsLastOpComplete = False
            bSock5Complete = False
            sLastop = "List"  'define last operation
            sListing = ""  'used to keep the directory listing

            objFTPDirList = Nothing
            objFTPDirList = New cFTPDirList
            bIsSockClosed = False

            'the code needs to be placed here to save the Present working directory
            sCurStatus = SendCommand("PWD", True)
            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                ' Val reads only the leading digits of the reply, so "550 ..." yields 550 and the
                ' error code becomes vbObjectError + 512 + 550.
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If
            ' An empty name lists the current directory, and a leading "/" is taken as absolute.
            ' Otherwise the name is appended to sParDir after GetRemoteDirectory. LIST itself is
            ' sent with the name as passed.
            If sRemoteDirectory = "" Then
                sParDir = m_sCurrentDirectory
            Else
                If sRemoteDirectory.Chars(0) = "/"c Then
                    sParDir = sRemoteDirectory
                Else
                    GetRemoteDirectory()
                    sParDir = sParDir + "/" + sRemoteDirectory
                End If
            End If

            Dim bLoop As Boolean = False


            ' At most two passes: a failed PASV, or InitDataSocket returning 1, switches m_bActive
            ' to active and loops once more, and the active branch always ends the loop. The
            ' switch is kept in the field, so later calls start in active mode.
            While bLoop = False

                If Me.m_bActive = False Then
                    sCurStatus = SendCommand("PASV", True)
                    If IsFTPError(sCurStatus) = True Then
                        Me.m_bActive = Not (Me.m_bActive)
                    Else


                        Dim iRes As Short = InitDataSocket(sGlobalControl)
                        If iRes = 1 Then
                            Me.m_bActive = Not (Me.m_bActive)
                        Else

                            bLoop = True

                        End If
                    End If
                Else
                    bLoop = True
                    sLocalHostname = GetIPAddress(Dns.GetHostName())
                    iPortNumber = GetFreePort()
                    RaiseEvent eCtrlMsgArrival("Port number : " & Str(iPortNumber) & vbCrLf)

                    ' VB "/" divides as Double, and assigning the result to an Integer rounds
                    ' instead of truncating, so Int takes the whole part of a quotient with a
                    ' fraction. Port 5000 gives 5000 / 256 = 19.53, Int gives 19; the lower part
                    ' is 5000 Mod 256 = 136, and 19 * 256 + 136 = 5000.
                    If iPortNumber / 256 >= 1 And iPortNumber Mod 256 <> 0 Then
                        iPortUpper = Int(iPortNumber / 256)
                    Else
                        iPortUpper = iPortNumber / 256
                    End If
                    iPortLower = iPortNumber Mod 256

                    SendCommand(GetPortString(sLocalHostname), True)
                    InitDataSocket(sGlobalControl)

                End If
            End While
            ' The listing is received in 512-byte blocks, and each block is decoded with the
            ' system default code page.
            ReDim bytDataArrs(CONTROL_BYTE_ARRAY_SIZE - 1) 'the array that holds the data to be transfered 

            If sRemoteDirectory = "" Then
                Debug.WriteLine("Listing of " + m_sCurrentDirectory)
                sCurStatus = SendCommand("LIST -aL", True)
            Else
                Debug.WriteLine("Listing of " + sRemoteDirectory)
                sCurStatus = SendCommand("LIST -aL " + sRemoteDirectory, True)
            End If

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            'passive mode file write
            If Me.m_bActive = False Then

            Else
                Dim iPollCount As Object = 0
                ' In active mode the server opens the data connection only after the transfer
                ' command. This waits up to 10 polls of 55 ms each, about 550 ms, and DoEvents
                ' keeps the form responsive while it waits.
                While sckDataSock.Connected = False
                    iPollCount = iPollCount + 1
                    If iPollCount > 10 Then
                        Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, "Can't open data connection")
                    End If
                    System.Threading.Thread.Sleep(55)
                    System.Windows.Forms.Application.DoEvents()
                End While
            End If

            While 1  'read data from the data socket into the listing buffer
                System.Array.Clear(bytDataArrs, 0, bytDataArrs.Length)
                i = sckDataSock.Receive(bytDataArrs, bytDataArrs.Length, 0)
                sListing = sListing + System.Text.Encoding.Default.GetString(bytDataArrs, 0, i)
                ' Receive returns 0 when the server closes the data connection, and that marks the
                ' end of the listing.
                If (i = 0) Then
                    sckDataSock.Close()
                    Exit While
                End If
            End While

            sCurStatus = GetReply()  'get the goodies

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                ' This reply check builds its code without the 512 offset and passes
                ' sGlobalControl as the message.
                Throw New FTPException(CType(vbObjectError + Val(sCurStatus), FTPErrors), sGlobalControl)
            End If

            ' FormatListing parses the whole accumulated text at once, so the complete listing is
            ' held in memory until this point.
            objFTPDirList = FormatListing(sListing)
            sListing = "" 'clean up memory from listing buffer

            bIsLastOpComplete = True
            ResetVariables()
            Return objFTPDirList


        Catch exp As Exception
            ' Failures are remapped: FtpException passes through, and the socket buffer-space
            ' error, matched by its message text, becomes FtpException -1. Other SocketExceptions
            ' become E_UNKNOWN_ERROR, ThreadAbortException returns Nothing, and anything else is
            ' rethrown as a plain Exception carrying only the message.
            ResetVariables()
            If exp.GetType.Equals(GetType(FtpException)) Or exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(-1, exp.Message)
                Else
                    Throw exp
                End If

            ElseIf exp.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                GetDirectoryListing = Nothing
            Else
                Throw New Exception(exp.Message)
            End If
        End Try


    End Function

    ''' <summary>
    ''' This public Sub changes the current working directory.
    ''' </summary>
    ''' <param name="sDirName">A String object containing the directory to change.</param>
    ''' <remarks>
    ''' The CWD command is sent to the server.
    ''' </remarks>
    Public Sub FTPChangeDirectory(ByVal sDirName As String)

        Dim sCurStatus As String

        Try
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            bIsLastOpComplete = False
            sLastop = "Cwd"
            InitializeBeforeStart()
            sCurStatus = SendCommand("CWD " + sDirName, True)
            ' A status of "0" passes as success even when IsFTPError flags it.
            If IsFTPError(sCurStatus) = True And sCurStatus <> "0" Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            Else
                ' The tracked directory is built locally, not read back with PWD. "/pub" plus
                ' "docs" gives "/pub/docs", and "/" plus "docs" first gives "//docs", which the
                ' Replace turns into "/docs".
                If sDirName.StartsWith("/") Then
                    m_sCurrentDirectory = sDirName
                    m_sCurrentDirectory = m_sCurrentDirectory.Replace("//", "/")
                Else
                    m_sCurrentDirectory = m_sCurrentDirectory & "/" & sDirName
                    m_sCurrentDirectory = m_sCurrentDirectory.Replace("//", "/")
                End If
            End If
            bIsLastOpComplete = True
            ResetVariables()
        Catch exp As Exception
            ' Same remapping as in GetDirectoryListing, except a ThreadAbortException is
            ' swallowed.
            ResetVariables()
            If exp.GetType.Equals(GetType(FtpException)) Or exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(-1, exp.Message)
                Else
                    Throw exp
                End If
            ElseIf exp.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'do nothing dont throw it to the user
            Else
                Throw New Exception(exp.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' This function uploads the specified file to the server.
    ''' </summary>
    ''' <param name="sSourceFile">A String object containing the source file to upload to the server</param>
    ''' <param name="sDestFile">A String object containing the destination file after the upload</param>
    ''' <param name="nTransferType">An FTPTransferType object specifying the type of
    ''' file transfer (ASCII or IMAGE).</param>
    ''' <returns>A Boolean object indicating the success or failure of the transfer.</returns>
    ''' <remarks>When the file is uploaded to any directory other than "the current directory"
    ''' you need to specify the full or relative path of the destination file</remarks>
    Function FileUpLoad(ByVal sSourceFile As String, ByVal sDestFile As String, _
                        Optional ByVal nTransferType As FTPTransferType = FTPTransferType.TRANSFER_IMAGE) As Boolean

        Dim sCurStatus As String
        Dim iIsPasvOk As Short
        Dim oFileInfo As FileInfo = New FileInfo(sSourceFile)
        Dim lNoOfBytesRead As Long

        Dim lFileSizeTotal As Long

        Try

            InitializeBeforeStart()

            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0

            ' Unlike the other operations, the busy check here marks the operation complete before
            ' throwing, and the catch block then calls ResetVariables.
            If bIsLastOpComplete = False Then
                bIsLastOpComplete = True
                Throw New FTPException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            End If
            bIsLastOpComplete = False
            bSock5Complete = False
            sLastop = "Upload"
            lTotByte = 0 'will get updated during the upload
            bIsSockClosed = False

            ' FileLen reads the local size once. The same figure goes into ALLO and into the final
            ' short-transfer check.
            lGlobalFileSize = FileLen(sSourceFile)
            lFileSizeTotal = lGlobalFileSize

            If nTransferType = FTPTransferType.TRANSFER_ASCII Then
                sCurStatus = SendCommand("TYPE A", True)
            ElseIf nTransferType = FTPTransferType.TRANSFER_IMAGE Then
                sCurStatus = SendCommand("TYPE I", True)
            End If

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            sCurStatus = SendCommand("ALLO " + Trim(Str(lGlobalFileSize)), True)

            ' A 5xx reply to ALLO is not raised, so a server that rejects or ignores ALLO still
            ' lets the upload go on. 452 gets its own quota message, and any other error reply
            ' fails the upload.
            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                If sCurStatus.StartsWith("5") = False Then
                    If Val(sCurStatus) = 452 Then
                        Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, "452 quota exceeded")
                    End If
                    Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
                End If

            End If

            'response will be null when quota is exceeded
            If sCurStatus.Trim() = "" Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, "Enough space may not be available on server")
            End If

            ' call into port and do a listen

           
            Dim bLoop As Boolean = False
            While bLoop = False

                If m_bActive = False Then
                    sCurStatus = SendCommand("PASV", True)
                    If IsFTPError(sCurStatus) = True Then
                        m_bActive = Not (m_bActive) 'after PASV gives an error fallback to Active transfer mode
                    Else

                        Dim sdbConn As String = sGlobalControl
                        iIsPasvOk = InitDataSocket(sdbConn)

                        If iIsPasvOk = 1 Then
                            m_bActive = Not (m_bActive) 'after PASVIP gives an error fallback to Active transfer mode
                        Else
                            bLoop = True
                        End If

                    End If
                Else
                    bLoop = True
                    Dim sLocalHostname As String
                    Dim iPortNumber As Integer

                    sLocalHostname = GetIPAddress(Dns.GetHostName())
                    iPortNumber = GetFreePort()
                    RaiseEvent eCtrlMsgArrival("Port number : " & Str(iPortNumber) & vbCrLf)

                    ' Same split as in GetDirectoryListing: port 5000 gives an upper part of 19
                    ' and a lower part of 136.
                    If iPortNumber / 256 >= 1 And iPortNumber Mod 256 <> 0 Then
                        iPortUpper = Int(iPortNumber / 256)
                    Else
                        iPortUpper = iPortNumber / 256
                    End If
                    iPortLower = iPortNumber Mod 256

                    SendCommand(GetPortString(sLocalHostname), True)
                    InitDataSocket(sGlobalControl)
                End If
            End While

            'check whether resume supported or not.
            If m_bIsResumeSupported Then
                ' REST 0 clears any restart offset left on the server, so STOR writes from byte 0.
                sCurStatus = SendCommand("REST 0", True)
            End If

            sCurStatus = SendCommand("STOR " + sDestFile, True)

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If
            bIsLastOpComplete = False
            'passive mode file write
            If Me.m_bActive = False Then

            Else
                Dim iPollCount As Short
                ' In active mode the server connects only after STOR. This waits about 550 ms, in
                ' 10 polls of 55 ms, before failing.
                While sckDataSock.Connected = False
                    iPollCount = iPollCount + 1
                    If iPollCount > 10 Then
                        Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, "Can't open data connection")
                    End If
                    System.Threading.Thread.Sleep(55)
                    System.Windows.Forms.Application.DoEvents()
                End While
            End If

            dtPrevious = Now()
            ' FileShare.Read lets other readers open the source file during the upload but blocks
            ' writers.
            oFileStream = File.Open(sSourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)

            sGlobalFileName = sSourceFile
            bIsFileOpened = True
            lBytesForSpeed = 0
            lNoOfBytesRead = 0
            iTimediffPrev = 0
            enterCount = 0


            ' The read buffer is bytDataArrs, which this method uses at its current size without
            ' reallocating it.
            lNoOfBytesRead = oFileStream.Read(bytDataArrs, 0, bytDataArrs.Length)

            While lNoOfBytesRead > 0
                ' Only the bytes actually read are sent, so the last, partial block does not carry
                ' stale buffer contents.
                sckDataSock.Send(bytDataArrs, CInt(lNoOfBytesRead), 0)
                RaiseSpeedEvent(lNoOfBytesRead, False)

                lNoOfBytesRead = oFileStream.Read(bytDataArrs, 0, bytDataArrs.Length)
            End While

            Debug.WriteLine("Total Time -  " & CStr(DateDiff(DateInterval.Second, dtPrevious, Now)) & "File--->" & sSourceFile)

            ' The data socket must be closed before GetReply. In stream mode, closing the data
            ' connection marks the end of the file, and only then does the server send the final
            ' transfer reply.
            oFileStream.Close()
            sckDataSock.Close()

            sCurStatus = GetReply()

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            ' Changing remote file modification time as Local File Time

            If m_bChangeModificationTimeAfterUpload And m_bIsRemoteModificationTimeSupported And m_bTimeBiasSucceded Then

                ' The bias moves local time to server time before it is sent. A bias of 60 minutes
                ' turns a local write time of 2:00 PM into 3:00 PM.
                Dim dtFileDate As DateTime = oFileInfo.LastWriteTime.AddMinutes(CDbl(m_iTimeBiasMinutes))
                ' The timestamp is fourteen digits, year(4) month day hour minute second, then a
                ' space and the remote file name. The reply is not checked, so a refused MDTM does
                ' not fail the upload.
                SendCommand("MDTM " & dtFileDate.Year.ToString("0000").Trim() & dtFileDate.Month.ToString("00").Trim() & dtFileDate.Day.ToString("00").Trim() & dtFileDate.Hour.ToString("00").Trim() & dtFileDate.Minute.ToString("00").Trim() & dtFileDate.Second.ToString("00").Trim() & " " & sDestFile, True)

            End If

            ' Fewer bytes counted in lTotByte than the file length means the upload was cut short,
            ' and it returns False. If the control connection has also dropped, that is raised as
            ' an error instead.
            If lFileSizeTotal > lTotByte Then

                lGlobalFileSize = 0

                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                End If

                bIsFileOpened = False

                bIsLastOpComplete = True
                ResetVariables()

                If Me.sckControlSock.Connected = False Then
                    Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
                End If

                Return False

            Else
                lGlobalFileSize = 0

                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                End If

                bIsFileOpened = False

                bIsLastOpComplete = True
                ResetVariables()
                Return True
            End If

        Catch exp As Exception

            ' Same remapping as in GetDirectoryListing, plus IO errors from the local file become
            ' E_UNKNOWN_ERROR, and a ThreadAbortException returns False.
            ResetVariables()

            If exp.GetType.Equals(GetType(FtpException)) Or exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(-1, exp.Message)
                Else
                    Throw exp
                End If
            ElseIf exp.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf IsIOException(exp) = True Then
                Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Return False
            Else
                Throw New Exception(exp.Message)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Downloads a remote file from the server.  sRemoteFile is mandatory, sLocalFile defaults to
    ''' sRemoteFile, nTransferType defaults to Image.
    ''' </summary>
    ''' <param name="sRemoteFile">A String object containing the remote filename to download.</param>
    ''' <param name="sLocalFile">A String object containing the local file at which to download.</param>
    ''' <param name="nTransferType">An FTPTransferTypes enumeration representing the type of data transfer to perform.  IMAGE=binary, ASCII=text.  Defaults to IMAGE.</param>
    ''' <returns>A Boolean object representing the success or failure of the operation.</returns>
    ''' <remarks></remarks>
    Public Function FileDownLoad(ByVal sRemoteFile As String, ByVal sLocalFile As String, Optional ByVal nTransferType As FTPTransferType = FTPTransferType.TRANSFER_IMAGE) As Boolean

        Try

            Dim lFileSize As Long

            ' The size is fetched first because the main overload compares it with the bytes
            ' received to detect a cancelled download.
            lFileSize = GetFileSize(sRemoteFile)
            Return FileDownLoad(sRemoteFile, sLocalFile, lFileSize, , nTransferType, dtNoModificationDate)

        Catch exp As Exception

            ' Errors from GetFileSize are remapped the same way as in the main overload.
            ResetVariables()

            If exp.GetType.Equals(GetType(FtpException)) Or exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(-1, exp.Message)
                Else
                    Throw exp
                End If
            ElseIf exp.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf IsIOException(exp) = True Then
                Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Return False
            Else
                Throw New Exception(exp.Message)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Downloads a remote file from the server.  sRemoteFile is mandatory, sLocalFile defaults to
    ''' sRemoteFile, nTransferType defaults to Image.
    ''' </summary>
    ''' <param name="sRemoteFile">A String object containing the remote filename to download.</param>
    ''' <param name="sLocalFile">A String object containing the local file at which to download.</param>
    ''' <param name="lFileSize">A Long object containing the file size</param>
    ''' <param name="bOverWrite">A Boolean Object containing flag for Overwrite</param>
    ''' <param name="nTransferType">An FTPTransferTypes enumeration representing the type of data transfer to perform.  IMAGE=binary, ASCII=text.  Defaults to IMAGE.</param>
    ''' <param name="dtModificationDate">DateTime object representing the Modification DateTime of the remote file</param>
    ''' <returns>A Boolean object representing the success or failure of the operation.</returns>
    ''' <remarks></remarks>
    Public Function FileDownLoad(ByVal sRemoteFile As String, ByVal sLocalFile As String, ByVal lFileSize As Long, _
    Optional ByVal bOverWrite As Boolean = True, Optional ByVal nTransferType As FTPTransferType = FTPTransferType.TRANSFER_IMAGE, _
    Optional ByVal dtModificationDate As DateTime = dtNoModificationDate) As Boolean

        Dim iIsPasvOk As Short
        Dim sCurStatus As String
        Dim lBytesRead As Long

        Dim lFileSizeTotal As Long

        bIsSockClosed = False

        Try
            InitializeBeforeStart()
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0

            If bIsLastOpComplete = False Then
                ResetVariables()
                Throw New FTPException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
            End If

            bIsLastOpComplete = False
            bSock5Complete = False
            ' Kept apart from lFileSize for the end-of-transfer comparison.
            lFileSizeTotal = lFileSize
            sLastop = "Download"
            lTotByte = 0 'will get updated during the download
            lGlobalFileSize = lFileSize

            ' This stays 0 until the data connection is open and the local file is created.
            iStartDownLoad = 0 'When set to True Download Begins

            If nTransferType = FTPTransferType.TRANSFER_ASCII Then
                sCurStatus = SendCommand("TYPE A", True)
            ElseIf nTransferType = FTPTransferType.TRANSFER_IMAGE Then
                sCurStatus = SendCommand("TYPE I", True)
            End If

            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            Dim bLoop As Boolean = False

            While bLoop = False
                If Me.m_bActive = False Then 'when no active port number is specified use Passive port
                    sCurStatus = SendCommand("PASV", True)


                    If IsFTPError(sCurStatus) = True Then
                        Me.m_bActive = Not (Me.m_bActive) 'after PASV gives an error fallback to Active transfer mode
                    Else

                        iIsPasvOk = InitDataSocket(sGlobalControl)


                        If iIsPasvOk = 1 Then
                            Me.m_bActive = Not (Me.m_bActive) 'after PASVIP gives an error fallback to Active transfer mode
                        Else

                            bLoop = True

                        End If
                    End If
                Else
                    bLoop = True
                    Dim sLocalHostname As String
                    Dim iPortNumber As Integer
                    sLocalHostname = GetIPAddress(Dns.GetHostName())
                    iPortNumber = GetFreePort()
                    RaiseEvent eCtrlMsgArrival("Port number : " & Str(iPortNumber) & vbCrLf)

                    ' Same split as in GetDirectoryListing: port 5000 gives an upper part of 19
                    ' and a lower part of 136.
                    If iPortNumber / 256 >= 1 And iPortNumber Mod 256 <> 0 Then
                        iPortUpper = Int(iPortNumber / 256)
                    Else
                        iPortUpper = iPortNumber / 256
                    End If
                    iPortLower = iPortNumber Mod 256

                    SendCommand(GetPortString(sLocalHostname), True)
                    InitDataSocket(sGlobalControl)
                End If

            End While

            If m_bIsResumeSupported = True Then
                ' REST 0 clears any restart offset left on the server, so RETR sends the file from
                ' byte 0.
                SendCommand("REST 0", True)
            End If

            sGlobalFileName = sRemoteFile
            ReDim bytDataArrs(CONTROL_BYTE_ARRAY_SIZE - 1) ' array to hold the data to be transfered 
            sCurStatus = SendCommand("RETR " + sRemoteFile, True)
            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            'passive mode file write
            If Me.m_bActive = False Then

            Else
                Dim iPollCount As Short
                ' In active mode the server connects only after RETR. This waits about 550 ms, in
                ' 10 polls of 55 ms, before failing.
                While sckDataSock.Connected = False
                    iPollCount = iPollCount + 1
                    If iPollCount > 10 Then
                        Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, "Can't open data connection")
                    End If
                    System.Threading.Thread.Sleep(55)
                    System.Windows.Forms.Application.DoEvents()
                End While
            End If

            ResetHRAttribute(sLocalFile)

            ' FileMode.Create truncates an existing local file. ResetHRAttribute runs first, on
            ' the untrimmed path.
            oFileStream = File.Open(Trim(sLocalFile), FileMode.Create)

            ' iStartDownLoad is set only once the local file is open and the data connection is
            ' up.
            iStartDownLoad = 1
            bIsLastOpComplete = False
            lBytesForSpeed = 0
            lBytesRead = 0
            iTimediffPrev = 0
            enterCount = 0
            dtPrevious = Now()

            While 1  'read data from winsock array(in bytarray) and write to file.
                System.Array.Clear(bytDataArrs, 0, bytDataArrs.Length)
                lBytesRead = sckDataSock.Receive(bytDataArrs, bytDataArrs.Length, 0)
                oFileStream.Write(bytDataArrs, 0, lBytesRead)
                RaiseSpeedEvent(lBytesRead, True)
                ' A zero-byte Receive means the server closed the data connection. The zero-length
                ' Write just before it adds nothing to the file.
                If lBytesRead <= 0 Then
                    sckDataSock.Close()
                    Exit While
                End If
            End While

            Debug.WriteLine("Total Time -  " & CStr(DateDiff(DateInterval.Second, dtPrevious, Now)) & "File--->" & sLocalFile)


            sCurStatus = GetReply()
            If IsFTPError(sCurStatus) = True Then
                bIsLastOpComplete = True
                Throw New FTPException(CType(vbObjectError + 512 + Val(sCurStatus), FTPErrors), sFTPError)
            End If

            sckDataSock.Close()
            oFileStream.Close()

            ' Setting File Modification Datetime as Remote FIle Datetime

            Dim oFileInfo As FileInfo = New FileInfo(sLocalFile)

            ' The 1/1/1857 1:01 AM value marks "no modification date given". The FileDownLoad
            ' overload without a date passes it, so the local time is left alone there.
            If m_bChangeModificationTimeAfterUpload And m_bIsRemoteModificationTimeSupported And m_bTimeBiasSucceded And Not DateTime.Equals(dtModificationDate, dtNoModificationDate) Then

                ' This reverses the bias that FileUpLoad adds before MDTM. With a bias of 60
                ' minutes, a remote time of 3:00 PM is stored locally as 2:00 PM.
                Dim dtFileDate As DateTime = dtModificationDate.AddMinutes(0 - m_iTimeBiasMinutes)
                oFileInfo.LastWriteTime = dtFileDate

            End If

            Threading.Thread.Sleep(100)

            ' lFileSize comes from the caller or from GetFileSize, so a size that does not match
            ' what arrives also reports False.
            If lFileSize > lTotByte Then 'If canceled by the user
                If Me.sckControlSock.Connected = False Then
                    Throw New FTPException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
                End If
                ResetVariables()  'So that ABOR Command is not sent to server
                Return False

            End If

            ResetVariables()
            Return True

        Catch exp As Exception
            ' Same remapping as in FileUpLoad.
            ResetVariables()

            If exp.GetType.Equals(GetType(FtpException)) Or exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                If exp.Message = "An operation on a socket could not be performed because the system lacked sufficient buffer space or because a queue was full" Then
                    Throw New FtpException(-1, exp.Message)
                Else
                    Throw exp
                End If
            ElseIf exp.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf IsIOException(exp) = True Then
                Throw New FTPException(FTPErrors.E_UNKNOWN_ERROR, exp.Message)
            ElseIf exp.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Return False
            Else
                Throw New Exception(exp.Message)
            End If

        End Try
    End Function

#End Region

End Class
End Namespace
