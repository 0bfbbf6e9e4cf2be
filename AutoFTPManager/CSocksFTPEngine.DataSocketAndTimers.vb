' Opens the FTP data connection, either directly, through a dial-up link or through a SOCKS4,
' SOCKS4A or SOCKS5 proxy, in passive mode (connect out) or active mode (listen and accept). It
' also holds the reply-wait loop, the reply-code classifier, the timeout and keep-alive timer
' handlers, listing-format dispatch, a few parsing helpers and dial-up setup. InitDataSocket turns
' the PASV reply or the stored active-mode port bytes into a high/low pair and passes it to
' ConnectDataSocket, which leaves the result in sckDataSock. WaitFor spins, pumping messages,
' until the shared iResponse matches an awaited code; CheckFTPError and tmrTimeout_Tick feed it
' through the fields iResponse, iErrFlag, iTimer and the two timeout flags. Most methods call
' ResetVariables on error, rethrow FtpException as is, ignore ThreadAbortException and rewrap any
' other exception as a plain Exception carrying only its message.
Imports System.Threading
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports AutoFTPManager.RasDial
Imports System.IO
Imports System.Runtime.InteropServices


Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine


#Region "declaration part"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds a fresh sckDataSock for the port given as two bytes. With a proxy it runs the SOCKS
    ''' handshake on the data socket itself; without one it connects to the FTP server (passive) or
    ''' binds, listens and starts an asynchronous accept (active), returning before the server has
    ''' connected.
    ''' </summary>
    Private Function ConnectDataSocket(ByVal iPortHigh As Integer, ByVal iPortLow As Integer)
        Try
            Dim iPort As Integer

            Dim bytSock4Arr(14) As Byte

            Dim bytSock5Arr(10) As Byte


            'Create a dataSocket
            ReDim bytDataArrs(CONTROL_BYTE_ARRAY_SIZE - 1)    'Buffer Size

            ' The old socket is shut down only if it is connected and Poll reports it readable
            ' within 1000 microseconds; it is closed in every case so its handle is freed before
            ' the field is replaced.
            If Not sckDataSock Is Nothing Then
                If sckDataSock.Connected AndAlso sckDataSock.Poll(1000, SelectMode.SelectRead) Then
                    sckDataSock.Shutdown(SocketShutdown.Both)
                End If
                sckDataSock.Close()
            End If

            sckDataSock = Nothing

            sckDataSock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' ReceiveTimeout is in milliseconds, so m_iTransferTimeout is multiplied by 1000 to
            ' treat it as seconds.
            sckDataSock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, m_iTransferTimeout * 1000)

            ' Rebuilds the port from its two bytes, high byte first: for 19 and 137 this gives 19
            ' * 256 + 137 = 5001.
            iPort = iPortHigh
            iPort = iPort * 256
            iPort = iPort + iPortLow

            'Connect to SOCKS Server.
            If m_iSocksType <> FTPConnectionTypes.SOCKTYPE_NOSOCK And m_iSocksType <> FTPConnectionTypes.SOCKTYPE_DIALUP Then
                'Connect to the PROXY
                Dim addrDataProxy As IPAddress = Nothing
                Dim sockDataProxy As IPEndPoint = Nothing
                Dim proxyDataHost As New Net.IPHostEntry

                ' In the proxy case the TCP connection goes to the proxy's stored address and
                ' port; the FTP server is reached only through the SOCKS request sent next.
                addrDataProxy = m_oProxyAddr

                RaiseEvent StatusMessage("Connecting to " & m_sProxyHost & " for data transfer")

                sockDataProxy = New IPEndPoint(addrDataProxy, m_iProxyPort)
                sckDataSock.Connect(sockDataProxy)

                RaiseEvent StatusMessage("Connected to " & m_sProxyHost & " for data transfer")

                'SOCKS4 -> Send the connect request (Port and the Host array).
                If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then
                    ' SOCKS4 request: version 4, command, two port bytes high first, four IPv4
                    ' bytes, then a null-terminated user ID.
                    bytSock4Arr(0) = 4 'ASCII 4

                    ' Command 1 is CONNECT (passive: the proxy connects out to the server);
                    ' command 2 is BIND (active: the proxy waits for the server to connect in).
                    If Not m_bActive Then
                        'Get FTP server to connect to the socks server.
                        bytSock4Arr(1) = 1 'ASCII 1	
                    Else
                        'Connect to the FTP server in Active FTP.
                        bytSock4Arr(1) = 2 'ASCII 2
                    End If

                    bytSock4Arr(2) = iPortHigh
                    bytSock4Arr(3) = iPortLow
                    ' sIParrs must already hold the four decimal parts of the server's address;
                    ' Val turns each into one byte.
                    bytSock4Arr(4) = Val(sIParrs(0))
                    bytSock4Arr(5) = Val(sIParrs(1))
                    bytSock4Arr(6) = Val(sIParrs(2))
                    bytSock4Arr(7) = Val(sIParrs(3))
                    bytSock4Arr(8) = 0	'NULL Terminator

                    ' Cuts the array to nine bytes, so the user ID sent is empty and only its null
                    ' terminator goes out.
                    ReDim Preserve bytSock4Arr(8)
                    sckDataSock.Send(bytSock4Arr)
                    Sock4ReplyAndValidate(sckDataSock)
                End If

                If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                    ' SOCKS4A needs 9 header bytes, the host name and a final null, so the upper
                    ' bound is name length + 9.
                    ReDim bytSock4Arr(Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length + 9)
                    bytSock4Arr(0) = 4 'ASCII 4

                    'Connect to the IDENT.
                    If Not m_bActive Then
                        bytSock4Arr(1) = 1  'ASCII 1
                    Else
                        bytSock4Arr(1) = 2   'ASCII 2
                    End If

                    bytSock4Arr(2) = iPortHigh
                    bytSock4Arr(3) = iPortLow
                    bytSock4Arr(4) = 0   'ASCII:0	
                    bytSock4Arr(5) = 0   'ASCII:0
                    bytSock4Arr(6) = 0   'ASCII:0	
                    bytSock4Arr(7) = 1   'ASCII:1
                    ' Ends the empty user ID; the host name starts at index 9 right after it.
                    bytSock4Arr(8) = 0   'ASCII:0

                    'Send the Host name array to the socks server.
                    Array.Copy(Text.Encoding.ASCII.GetBytes(Me.m_sHostName), 0, _
                     bytSock4Arr, 9, Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length)
                    bytSock4Arr(Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length + 9) = 0 'Null terminate it 

                    ReDim Preserve bytSock4Arr(9 + Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length)
                    sckDataSock.Send(bytSock4Arr)
                    Sock4ReplyAndValidate(sckDataSock)

                End If

                ' SOCKS5 greeting: version 5, one method offered, then that method.
                If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                    'Send SOCKS AUTH request.
                    bytSock5Arr(0) = 5
                    bytSock5Arr(1) = 1
                    ' Method 0 means no authentication and 2 means username/password; only the
                    ' chosen one is offered.
                    If m_bUseSock5Auth = False Then
                        bytSock5Arr(2) = 0
                    Else
                        bytSock5Arr(2) = 2
                    End If
                    ReDim Preserve bytSock5Arr(2)
                    sckDataSock.Send(bytSock5Arr)


                    ' The method-selection reply must be read before any sub-negotiation or
                    ' request is sent, since the proxy answers strictly in order.
                    ReadSock5FirstReplyAndValidate(sckDataSock)

                    If m_bUseSock5Auth = True Then
                        ' Username/password sub-negotiation runs only when method 2 was offered,
                        ' and its reply is checked before the connect request.
                        sckDataSock.Send(GetSock5AuthBytArr(m_sSOCK5UserName, m_sSOCK5UserPassWord))
                        ReadSock5AuthReplyAndValidate(sckDataSock)
                    End If
                    ' Sized for the longer, host-name form: 4 header bytes, 1 length byte, the
                    ' name and 2 port bytes; the IPv4 form below trims it.
                    ReDim bytSock5Arr(Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length + 7)

                    'give the SOCKS connect request
                    If sIParrs(0) <> "" Then
                        'Give the DstIP for IDENT.
                        bytSock5Arr(0) = 5

                        ' Same command choice as SOCKS4: CONNECT for passive, BIND for active.
                        If Not m_bActive Then
                            'Get FTP server to connect to the socks server.
                            bytSock5Arr(1) = 1
                        Else
                            'Connect to the FTP server in Active FTP.
                            bytSock5Arr(1) = 2
                        End If
                        ' Reserved byte 0, then address type 1 for a four-byte IPv4 address.
                        bytSock5Arr(2) = 0
                        bytSock5Arr(3) = 1

                        bytSock5Arr(4) = Val(sIParrs(0))
                        bytSock5Arr(5) = Val(sIParrs(1))
                        bytSock5Arr(6) = Val(sIParrs(2))
                        bytSock5Arr(7) = Val(sIParrs(3))

                        ' In SOCKS5 the port follows the address, again high byte first.
                        bytSock5Arr(8) = iPortHigh
                        bytSock5Arr(9) = iPortLow
                        bytSock5Arr(10) = 0	'NULL Terminator

                        ' Keeps indexes 0 to 9: the 4-byte header, 4 address bytes and 2 port
                        ' bytes.
                        ReDim Preserve bytSock5Arr(9)

                    Else
                        'Give the Host Name for IDENT.

                        Dim bytTempArr(2) As Byte

                        ' Host-name form, used when no numeric address parts are stored; here the
                        ' command is 1 whatever the mode.
                        bytSock5Arr(0) = 5
                        bytSock5Arr(1) = 1
                        bytSock5Arr(2) = 0
                        ' Address type 3 is a domain name preceded by its one-byte length.
                        bytSock5Arr(3) = 3
                        bytSock5Arr(4) = Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length

                        Array.Copy(Text.Encoding.ASCII.GetBytes(Me.m_sHostName), 0, _
                                   bytSock5Arr, 5, Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length)

                        ' The port bytes are placed after the name; the third, zero byte is
                        ' dropped by the ReDim that follows.
                        bytTempArr(0) = iPortHigh
                        bytTempArr(1) = iPortLow
                        bytTempArr(2) = 0

                        Array.Copy(bytTempArr, 0, bytSock5Arr, 5 + Text.Encoding.ASCII.GetBytes(Me.m_sHostName).Length, _
                                   bytTempArr.Length)

                        ' Keeps 5 + name length + 2 bytes, ending right after the low port byte;
                        ' the ASCII byte count equals the character count, so m_sHostName.Length
                        ' is used directly.
                        ReDim Preserve bytSock5Arr(5 + m_sHostName.Length + 1)

                    End If
                    sckDataSock.Send(bytSock5Arr)
                    ' The connect reply is validated before returning, so a refused request
                    ' surfaces here, not on the first data read.
                    ReadSock5SecondReplyAndValidate(sckDataSock)

                End If
            End If

            ' Without SOCKS the data socket talks to the FTP server directly.
            If m_iSocksType = FTPConnectionTypes.SOCKTYPE_NOSOCK Or m_iSocksType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                'If no SOCKS or with DialUp connection.
                Dim addrDataHost As IPAddress = Nothing
                Dim sockDataHost As IPEndPoint = Nothing
                Dim HostDataEntry As New Net.IPHostEntry

                If Not m_bActive Then
                    'Connect to the data port.
                    addrDataHost = Me.m_oFTPIPAddr
                    ' Passive mode: connects to the server's stored address at the port taken from
                    ' the PASV reply.
                    sockDataHost = New IPEndPoint(addrDataHost, iPort)
                    RaiseEvent StatusMessage("Connecting to " & m_sHostName & " for data transfer")
                    sckDataSock.Connect(sockDataHost)
                    RaiseEvent StatusMessage("Connected to " & m_sHostName & " for data transfer")
                Else
                    'Active data connection implement.
                    Dim sockIPEndPoint As IPEndPoint
                    Try
                        'Waiting for the FTP server to connect.
                        RaiseEvent StatusMessage("Waiting for FTP server to connect for data transfer.")

                        'Perform a DNS lookup.
                        addrDataHost = Dns.Resolve(Dns.GetHostName()).AddressList(0)

                        sockIPEndPoint = New IPEndPoint(addrDataHost, iPort)

                        'Now assign the data port for listening.
                        sckDataSock.Bind(sockIPEndPoint)
                        'Listen for data connections.
                        sckDataSock.Listen(1)

                        'Start Accepting connections.
                        sckDataSock.BeginAccept(AddressOf AcceptDataConnection, Nothing)

                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            End If

        Catch ex As Exception
            ' State is reset before the exception is classified, so callers always see the engine
            ' reset after a failed connect.
            Me.ResetVariables()

            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            ElseIf ex.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then
                ' A socket error closes the half-built data socket and is reported as a closed
                ' data connection.
                sckDataSock.Close()
                Throw New FtpException(FTPErrors.E_DATA_CONNECTION_CLOSED, ex.Message)
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Detects the server's listing format from the raw text and hands the whole text to the
    ''' matching parser; any unrecognised format falls back to the Unix parser.
    ''' </summary>
    Private Function FormatListing(ByVal sData As String) As cFTPDirList
        Try
            Dim oFTPDirItem As New cFTPDirItem
            Dim oFTPDirList As New cFTPDirList
            Dim oFTPSystemType As FTPSystemType

            oFTPSystemType = IdentifyListingType(sData)

            Select Case oFTPSystemType
                Case FTPSystemType.UNIX
                    Return GetUnixListing(sData)
                Case FTPSystemType.Windows
                    Return GetWindowsListing(sData)
                Case FTPSystemType.Netware
                    Return GetNetwareListing(sData)
                Case FTPSystemType.VMS_Multinet
                    Return GetVMSMultinetListing(sData)
                Case Else
                    Return GetUnixListing(sData)
            End Select

        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Blocks until the reply code in iResponse equals sWaitFor1 or sWaitFor2, a timeout flag is
    ''' raised, or an error is thrown. It returns the awaited code or, if a different code arrived,
    ''' that code; for example waiting for "226" while the server sends 550 returns "550".
    ''' </summary>
    Private Function WaitFor(ByRef sWaitFor1 As String, Optional ByRef sWaitFor2 As String = "") As String
        Try
            Dim sWaitReply As String

            ' During an abort, waits other than the abort command itself return at once as if the
            ' code had arrived.
            If bAborted And Not bIsAbortCommand Then
                Return sWaitFor1
            End If

            ' Before login the control socket may not be connected yet, so the check is skipped
            ' when sLastop is "Login".
            If sckControlSock.Connected = False And sLastop <> "Login" Then
                Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
            End If


            ' CheckFTPError reads sGlobalWaitFor to end this loop when an error reply arrives, so
            ' it must be set before waiting.
            sGlobalWaitFor = sWaitFor1
            bTimeOutOccurred = False
            bTransTimeOutOccurred = False
            tmrTimeout.Enabled = True
            ' Str puts a leading space before positive numbers, which Trim removes so 226 compares
            ' equal to "226".
            While Trim(Str(iResponse)) <> sWaitFor1 And Trim(Str(iResponse)) <> sWaitFor2

                If bTimeOutOccurred = True Then
                    ' A timeout during a keep-alive command ends the wait quietly, returning
                    ' Nothing, instead of throwing.
                    If Not bKeepAlive Then
                        Throw New FtpException(FTPErrors.E_TIME_OUT, "Command timed out")
                    Else
                        bIsLastOpComplete = True
                        tmrTimeout.Enabled = False
                        Exit Function
                    End If
                End If

                If bTransTimeOutOccurred = True Then
                    bIsLastOpComplete = True
                    tmrTimeout.Enabled = False
                    If Not bKeepAlive Then
                        Throw New FtpException(FTPErrors.E_TRANSFER_TIME_OUT, "Transfer timed out")
                    Else
                        Exit Function
                    End If

                End If

                ' Outside transfers the loop polls every 55 ms; during uploads, and downloads once
                ' iStartDownLoad is 1, it polls every 1 ms.
                If sLastop <> "Download" And sLastop <> "Rdownload" And sLastop <> "Upload" And sLastop <> "Rupload" Then
                    Thread.Sleep(55)
                Else
                    If (sLastop = "Download" Or sLastop = "Rdownload") And iStartDownLoad = 1 Then
                        Thread.Sleep(1)
                    Else
                        If sLastop = "Upload" Or sLastop = "Rupload" Then
                            Thread.Sleep(1)
                        Else
                            Thread.Sleep(55)
                        End If
                    End If
                End If

                ' DoEvents processes queued window messages so Tick handlers such as
                ' tmrTimeout_Tick can run while this loop holds the thread.
                System.Windows.Forms.Application.DoEvents()
            End While
            ' iErrFlag holds the code CheckFTPError last parsed, which may differ from the awaited
            ' one when an error reply ended the loop.
            sWaitReply = Trim(Str(iErrFlag))
            If sWaitReply <> sWaitFor1 Then
                WaitFor = Trim(Str(iErrFlag))
            Else
                WaitFor = Trim(sWaitFor1)
            End If
            ' Clears the shared reply state and the tick count so the next wait starts fresh.
            iErrFlag = 0
            iResponse = 0
            tmrTimeout.Enabled = False
            iTimer = 0

        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Works out the data port and opens the data socket. It returns 0 on success and 1 when a
    ''' passive-mode connect fails with an FtpException; in active mode that exception is rethrown.
    ''' </summary>
    Private Function InitDataSocket(ByVal sPassive As String) As Short
        Try
            'Passive FTP.
            Dim i As Integer
            Dim k As Integer

            If Not m_bActive Then
                ' A PASV reply ends with "(h1,h2,h3,h4,p1,p2)"; the second-to-last comma field is
                ' p1, and the last field up to ")" is p2, so "…,19,137)" gives 19 and 137.
                If InStr(1, sPassive, "227 ") > 0 Then
                    Dim sIPArr() As String
                    Dim nTemp As Integer
                    Dim iPortUpper As Integer
                    sIPArr = Split(sPassive, ",", , CompareMethod.Text)
                    nTemp = CInt(sIPArr(UBound(sIPArr) - 1))
                    sIPArr = Split(sIPArr(UBound(sIPArr)), ")")
                    iPortUpper = Val(sIPArr(0))
                    i = Val(nTemp)
                    ' If the reply has no "227 ", i and k stay 0 and port 0 is passed on.
                    k = Val(iPortUpper)	'First divide the port
                End If
            Else
                ' Active mode uses the port bytes stored in the class fields, not the local
                ' iPortUpper declared in the passive branch.
                i = iPortUpper
                k = iPortLower
            End If

            'Connect or open a data socket.

            ConnectDataSocket(i, k)
            InitDataSocket = 0
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                If Not m_bActive Then
                    InitDataSocket = 1
                    Exit Function
                Else
                    Throw ex
                End If
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Sets sParDir from the PWD-style reply left in sGlobalControl, such as 257 "/pub" …, by
    ''' dropping its first five characters (code, space and opening quote) and cutting at the next
    ''' double quote, giving /pub.
    ''' </summary>
    Private Sub GetRemoteDirectory()
        Try
            Dim sQuote As String
            IterateToGetCurrentDir()
            ' sQuote starts as Nothing, so this leaves a single double-quote character.
            sQuote = sQuote & """"
            sParDir = Left(Right(sGlobalControl, Len(sGlobalControl) - 5), InStr(1, Right(sGlobalControl, Len(sGlobalControl) - 5), sQuote) - 1)
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Joins every part of sFileName except the last with sSeparator: "a/b/c.txt" with "/" gives
    ''' "a/b". A name without the separator returns Nothing, and "/x" returns an empty string.
    ''' </summary>
    Private Function GetFolder(ByVal sFileName As String, ByVal sSeparator As String) As String
        'Return folder name. i.e all but last item.
        Try
            Dim sFolder As String
            Dim side As Short
            Dim sTemparr() As String
            sTemparr = Split(sFileName, sSeparator)
            For side = LBound(sTemparr) To UBound(sTemparr) - 1
                If side <> LBound(sTemparr) Then sFolder = sFolder & sSeparator
                sFolder = sFolder & sTemparr(side)
            Next
            GetFolder = sFolder
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Parses the reply's three-digit code into iErrFlag and stores its first line in sFTPError.
    ''' For the listed 4xx and 5xx codes it also sets iResponse to the awaited code, so WaitFor
    ''' stops and returns the error code.
    ''' </summary>
    Private Sub CheckFTPError(ByVal sControlStr As String)
        'Set the Global variables to iErrFlag and iResponse
        Try
            Dim i As Short
            Dim j As Short
            Dim sArray(16) As String
            sArray(0) = "500"
            sArray(1) = "501"
            sArray(2) = "502"
            sArray(3) = "503"
            sArray(4) = "504"
            sArray(5) = "530"
            sArray(6) = "532"
            sArray(7) = "550"
            sArray(8) = "551"
            sArray(9) = "552"
            sArray(10) = "553"
            sArray(11) = "421"
            sArray(12) = "425"
            sArray(13) = "426"
            sArray(14) = "450"
            sArray(15) = "451"
            sArray(16) = "452"
            ' Replies of two characters or fewer leave the code at 0. The reply must contain a
            ' CRLF; without one Substring throws and the method raises a plain Exception after
            ' ResetVariables.
            If Len(sControlStr) > 2 Then
                i = Val(Mid(sControlStr, 1, 3))
                sFTPError = sControlStr
                sFTPError = sFTPError.Substring(0, sFTPError.IndexOf(vbCrLf))
            End If
            For j = 0 To 16
                If i = Val(Trim(sArray(j))) Then
                    '550 getting
                    iResponse = Val(sGlobalWaitFor)
                    iErrFlag = i
                    Exit Sub
                End If
            Next
            ' Codes not in the list only update iErrFlag; iResponse is left for the normal reply
            ' path to set.
            iErrFlag = i
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Compares the tick count in iTimer with the operation limit for ordinary commands, or the
    ''' transfer limit for the four transfer operations. On expiry it closes any open file stream,
    ''' sets the matching flag, clears the other one, stops the timer and resets the count,
    ''' returning the timeout code; otherwise it returns 0.
    ''' </summary>
    Private Function CheckTimer() As Long
        Try
            If iTimer > m_iOperatonTimeout And (sLastop <> "Download") And (sLastop <> "Rdownload") And (sLastop <> "Upload") And (sLastop <> "Rupload") Then
                CheckTimer = FTPErrors.E_TIME_OUT
                bTransTimeOutOccurred = False
                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                    oFileStream = Nothing
                End If
                bTimeOutOccurred = True
                tmrTimeout.Enabled = False
                iTimer = 0
            ElseIf iTimer > m_iTransferTimeout And (sLastop = "Download" Or sLastop = "Rdownload" Or sLastop = "Upload" Or sLastop = "Rupload") Then
                CheckTimer = FTPErrors.E_TRANSFER_TIME_OUT
                bTimeOutOccurred = False
                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                    oFileStream = Nothing
                End If
                bTransTimeOutOccurred = True
                tmrTimeout.Enabled = False
                iTimer = 0
            Else
                CheckTimer = 0
            End If
        Catch
            ResetVariables()
        End Try
    End Function
    ''' <summary>
    ''' Treats any string containing a colon as a time, so "12:30" returns True and a value without
    ''' a colon returns False.
    ''' </summary>
    Private Function IsTime(ByVal sTime As String) As Boolean
        Try
            If InStr(1, sTime, ":") > 0 Then
                IsTime = True
            Else
                IsTime = False
            End If
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If

        End Try
    End Function
    Private Function IsIPAddress(ByVal sHostNm As String) As Boolean
        Try
            Dim iLoop As Short
            Dim sIPStrings() As String

            sIPStrings = Split(sHostNm, ".")
            iLoop = 0
            If UBound(sIPStrings) = 3 Then
                For iLoop = 0 To 3
                    If Not IsNumeric(sIPStrings(iLoop)) Then Exit For
                Next
            End If

            If iLoop = 4 Then
                IsIPAddress = True
            Else
                IsIPAddress = False
            End If
        Catch ex As Exception
            Me.ResetVariables()
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'Do nothing.Ignore the error
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Each tick adds one to iTimer, reports it through eTimer and lets CheckTimer decide on a
    ''' timeout; the flags set here are what WaitFor polls.
    ''' </summary>
    Private Sub tmrTimeout_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTimeout.Tick
        Dim iReturnTim As Long
        Try
            iTimer = iTimer + 1
            RaiseEvent eTimer(iTimer)
            iReturnTim = CheckTimer()
            If iReturnTim = FTPErrors.E_TIME_OUT Then
                'Timeout occurred.
                bTimeOutOccurred = True
            ElseIf iReturnTim = FTPErrors.E_TRANSFER_TIME_OUT Then
                'Transfer timeout.
                bTransTimeOutOccurred = True
            End If
        Catch
            ' On failure the counter and both flags are cleared so WaitFor does not act on a
            ' half-updated state.
            iTimer = 0
            bTransTimeOutOccurred = False
            bTimeOutOccurred = False
        End Try
    End Sub
    ''' <summary>
    ''' Counts ticks only while no operation is running; once the count passes m_iKeepAliveInterval
    ''' and the session is logged in, it sends m_sKeepAliveCommand to keep the control connection
    ''' alive.
    ''' </summary>
    Private Sub tmrKeepAlive_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrKeepAlive.Tick
        Try
            If Not m_bKeepAlive Then Exit Sub

            If bIsLastOpComplete Then
                iKeepAliveSecs = iKeepAliveSecs + 1
            End If
            If iKeepAliveSecs > m_iKeepAliveInterval And bIsLastOpComplete And m_bLoggedIn Then
                If sckControlSock.Connected = True Then
                    ' bKeepAlive stays True only for the duration of SendCommand, so a timeout in
                    ' that command's WaitFor ends it quietly instead of throwing.
                    bKeepAlive = True
                    iKeepAliveSecs = 0
                    SendCommand(m_sKeepAliveCommand, True)
                    bKeepAlive = False
                End If
                ' The counter is reset even when the control socket is disconnected, so the check
                ' is retried only after another full interval.
                iKeepAliveSecs = 0
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("Exiting from tmKeepAlive_tick bcoz : " & ex.Message)
            Me.ResetVariables()
        End Try
    End Sub
    ''' <summary>
    ''' Maps a SOCKS reply code to an FtpException with a readable message and always throws; it
    ''' never returns a value. An unmapped code is reported with the number in the text.
    ''' </summary>
    Private Function ThrowSockExc(ByVal nSockErrCode As Long)
        Select Case nSockErrCode
            Case FTPErrors.SOCK_E4_1
                Throw New FtpException(FTPErrors.SOCK_E4_1, "SOCKS 4 proxy Error : Request rejected or failed")
            Case FTPErrors.SOCK_E4_2
                Throw New FtpException(FTPErrors.SOCK_E4_2, "SOCKS 4 proxy Error : Request rejected because SOCKS server cannot connect to identd on the client")
            Case FTPErrors.SOCK_E5_1
                Throw New FtpException(FTPErrors.SOCK_E5_1, "SOCKS 5 proxy Error : General SOCKS server failure")
            Case FTPErrors.SOCK_E5_2
                Throw New FtpException(FTPErrors.SOCK_E5_2, "SOCKS 5 proxy Error : Connection not allowed by ruleset")
            Case FTPErrors.SOCK_E5_3
                Throw New FtpException(FTPErrors.SOCK_E5_3, "SOCKS 5 proxy Error : Network unreachable")
            Case FTPErrors.SOCK_E5_4
                Throw New FtpException(FTPErrors.SOCK_E5_4, "SOCKS 5 proxy Error : Host unreachable")
            Case FTPErrors.SOCK_E5_5
                Throw New FtpException(FTPErrors.SOCK_E5_5, "SOCKS 5 proxy Error : Connection refused")
            Case FTPErrors.SOCK_E5_6
                Throw New FtpException(FTPErrors.SOCK_E5_6, "SOCKS 5 proxy Error : TTL expired")
            Case FTPErrors.SOCK_E5_7
                Throw New FtpException(FTPErrors.SOCK_E5_7, "SOCKS 5 proxy Error : Command not supported")
            Case FTPErrors.SOCK_E5_8
                Throw New FtpException(FTPErrors.SOCK_E5_8, "SOCKS 5 proxy Error :  Address type not supported")
            Case Else
                Throw New FtpException(FTPErrors.SOCK_E_UNKNOWN_RETURN_CODE, "Unknown reply code : " & Str(nSockErrCode))
        End Select
    End Function
    ''' <summary>
    ''' Callback for the active-mode BeginAccept; it completes the accept, swaps the connected
    ''' socket into sckDataSock and closes the listener.
    ''' </summary>
    Private Sub AcceptDataConnection(ByVal ar As IAsyncResult)
        Dim oListenSock As Socket = sckDataSock
        Try
            ' This replaces the listening socket in sckDataSock with the accepted one and
            ' closes the listening socket. If EndAccept fails, the listening socket is closed.
            sckDataSock = oListenSock.EndAccept(ar)
            oListenSock.Close()
            RaiseEvent StatusMessage("Connection accepted from FTP server for data transfer.")
        Catch ex As Exception
            ' This comparison closes the listener only if the swap has not happened, so a failure
            ' after a successful EndAccept never closes the accepted socket.
            If sckDataSock Is oListenSock Then
                oListenSock.Close()
                RaiseEvent StatusMessage("Data connection from FTP server could not be accepted: " & ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the named dial-up connection is up and returns True once it is, or False if the
    ''' user declines the prompt. A new cRasDial replaces m_oRasDial on every call.
    ''' </summary>
    Private Function RasDial(ByVal sDialUpConnString As String, ByVal bAutoDialUp As Boolean) As Boolean
        m_oRasDial = New cRasDial
        Dim iReponse As String
        'Check if an appropriate connection is already dialed or not
        'If it is dialUped Then simply return as True
        'Else if the bautodialup paramter is true then dialup the mentioned connection
        'And return true
        'Else if the bautodialup paramter is false, prompt the user with
        'A MsgBox confirmation dialog whether to dial up or not
        If m_oRasDial.IsRasConnDialed(sDialUpConnString) Then
            Return True
        End If
        If Not bAutoDialUp Then
            'User would be prompted before dialup,  Show confirmation dialog
            If MsgBox("Do you want to dial the " & sDialUpConnString & " connection?", _
                      MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Auto DialUp") = MsgBoxResult.No Then
                Return False
            End If
        End If
        ' WaitFor then polls until iResponse becomes 999; any other result throws
        ' E_RAS_COULD_NOT_CONNECT with gsRasConnectionMessage. Unless the control socket is
        ' connected, WaitFor waits here only when sLastop is "Login".
        m_oRasDial.Dial(sDialUpConnString, Nothing)
        iReponse = WaitFor("999")
        If iReponse <> "999" Then
            Throw New FtpException(FTPErrors.E_RAS_COULD_NOT_CONNECT, gsRasConnectionMessage)
        Else
            Return True
        End If
    End Function

#End Region

End Class
End Namespace
