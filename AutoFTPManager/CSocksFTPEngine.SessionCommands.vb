' Sends single FTP control-channel commands (transfer mode, abort, STAT, SIZE, SYST, recursive
' delete) and builds SOCKS 4, 4a and 5 connect requests for a proxy. Most public commands stop the
' keep-alive timer, zero its counter, clear bIsLastOpComplete, send one command through
' SendCommand and check the reply with IsFTPError. They then call ResetVariables on both success
' and failure. Reply text is read back from sGlobalControl, and failures surface as FtpException:
' socket errors are wrapped and thread aborts are swallowed. Option Strict Off lets the packet
' builders assign strings and integers straight into byte slots.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports System.IO
Imports AutoFTPManager.modFTPDecl
Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine
	
	''' <summary>
	''' SetTimeBias fills the bias minutes and its success flag; the two modification-time flags
	''' start False and nothing here changes them.
	''' </summary>
	Private m_bChangeModificationTimeAfterUpload As Boolean = False
	Private m_bIsRemoteModificationTimeSupported As Boolean = False
	Private m_bTimeBiasSucceded As Boolean = False
	Private m_iTimeBiasMinutes As Integer = 0
	
	''' <summary>
	''' Despite the name, this mirrors the control socket's state: IsConnected sets it from
	''' IsSocketConnected on each call, not from a login reply.
	''' </summary>
	Private m_bLoggedIn As Boolean = False
	
	
	
	''' <summary>
	''' CreatePacket reallocates this buffer to the exact request length (9 bytes for SOCKS 4, 10
	''' plus the host name length for 4a), so its starting 32 bytes never reach the proxy as is.
	''' </summary>
	Private bytSv4controls(31) As Byte

    ''' <summary>
    ''' CreatePacket reallocates this to 10 bytes for an IPv4 target, or 7 plus the name length for
    ''' a domain-name target.
    ''' </summary>
    Private bytSv5controls(10) As Byte
    ''' <summary>
    ''' Holds the four dotted-quad parts last split by BreakIPAddress, with index 0 the leftmost.
    ''' </summary>
    Private sIParrs(3) As String
    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds CONTROL_BYTE_ARRAY_SIZE + 1 bytes, while
    ''' the data buffer on the next line holds exactly CONTROL_BYTE_ARRAY_SIZE.
    ''' </summary>
    Private bytControlArrs(CONTROL_BYTE_ARRAY_SIZE) As Byte
    Private bytDataArrs(CONTROL_BYTE_ARRAY_SIZE - 1) As Byte

	''' <summary>
	''' Dim at class level declares a Private field, like the ones before it.
	''' </summary>
	Dim bytKeepAlive(CONTROL_BYTE_ARRAY_SIZE) As Byte

	'******************************************************************************/
	'*Function Name		- SetFTPMode
	'*Input				- iTransferMode As FTPTransferModes
	'*Return Value		- None
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Sub SetFTPMode(ByVal iTransferMode As FTPTransferModes)
		
		Dim sResultArr As String
		Try
			
			' The keep-alive timer is stopped and its counter zeroed before the command is sent;
			' every command method here uses this same preamble.
			InitializeBeforeStart()
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			
			bIsLastOpComplete = False
			sLastop = "Mode"
			'set transfer mode
			If iTransferMode = FTPTransferModes.FTP_TRANSFER_STREAM Then
				' At most one of the three tests can match; any other mode value sends nothing and
				' leaves sResultArr as Nothing when it reaches IsFTPError.
				sResultArr = SendCommand("MODE S", True)
			End If
			If iTransferMode = FTPTransferModes.FTP_TRANSFER_COMPRESSED Then
				sResultArr = SendCommand("MODE C", True)
			End If
			If iTransferMode = FTPTransferModes.FTP_TRANSFER_BLOCK Then
				sResultArr = SendCommand("MODE B", True)
			End If
			If IsFTPError(sResultArr) Then
				bIsLastOpComplete = True
				'reset internal variables
				ResetVariables()
				' The error code is SOCK_E_GENERIC plus the reply's numeric prefix: for "504
				' Command not implemented", Val gives 504, so the code is SOCK_E_GENERIC + 504.
				Throw New FtpException(CType((FTPErrors.SOCK_E_GENERIC + CDbl(Val(sResultArr))), FTPErrors), sFTPError)
			End If
			'reset internal variables
			ResetVariables()
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			' Exact types are compared with GetType.Equals, so a class derived from FtpException
			' or SocketException takes the last branch and is rethrown as a plain Exception that
			' keeps only the message.
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Sub
	'******************************************************************************/
	'*Function Name		- SetFTPTimeOut
	'*Input				- iOperationSeconds As Short
	'					 iTransferSeconds As Short
	'*Return Value		- None
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Sub SetFTPTimeOut(ByVal iOperationSeconds As Short, ByVal iTransferSeconds As Short)
		' Both timeouts are stored as given, with no range check, so zero or negative seconds pass
		' straight through.
		m_iOperatonTimeout = iOperationSeconds
		m_iTransferTimeout = iTransferSeconds
		
	End Sub
	'******************************************************************************/
	'*Function Name		- IsConnected
	'*Input				- none
	'*Return Value		- Boolean
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Function IsConnected() As Boolean
		Try
			
			' Reports whether the control socket is connected and caches that in m_bLoggedIn.
			If IsSocketConnected(sckControlSock) Then
				m_bLoggedIn = True
			Else
				
				m_bLoggedIn = False
			End If
			IsConnected = m_bLoggedIn
			
		Catch excExcep As System.Exception
			
			ResetVariables()
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				IsConnected = m_bLoggedIn
				' On a thread abort, the previously cached value is returned unchanged.
				Exit Function
			ElseIf excExcep.GetType.Equals(GetType(System.ObjectDisposedException)) Then 
				'this occurs when the socket has been closed and we try to access it's properties
				m_bLoggedIn = False
				' A disposed control socket is reported as not connected instead of raising an
				' error.
				IsConnected = m_bLoggedIn
				Exit Function
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
		
	End Function
	'******************************************************************************/
	'*Function Name		- Abort
	'*Input				- none
	'*Return Value		- Boolean
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Function Abort() As Boolean
		Try
			
			Dim sResultArr As String
			
			InitializeBeforeStart()
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			' Both abort flags are set before the branch, so they are already set on the upload
			' path and on the ABOR path.
			bAborted = True
			bIsAbortCommand = True
			bIsLastOpComplete = False
			' During an upload no ABOR is sent. The data socket is closed locally, the local file
			' stream is released, the global size is zeroed, and True is returned without any
			' server reply.
			If sLastop = "Upload" Or sLastop = "Rupload" Then
				
				sckDataSock.Close()
				bIsSockClosed = True
				bIsFileOpened = False
				bIsLastOpComplete = True
				lGlobalFileSize = 0
				If Not oFileStream Is Nothing Then
					oFileStream.Close()
				End If
				ResetVariables()
				Abort = True
				Exit Function
			End If
			' For any other last operation, ABOR goes out on the control socket. The result is
			' True unless IsFTPError flags the reply, and the local file stream is closed either
			' way.
			sResultArr = SendCommand("ABOR", True)
			If Not IsFTPError(sResultArr) Then
				Abort = True
			Else
				
				Abort = False
			End If
			
			If Not oFileStream Is Nothing Then
				oFileStream.Close()
			End If
			
			'reset internal variables
			ResetVariables()
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				Abort = False
				Exit Function
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Function
	'******************************************************************************/
	'*Function Name		- FTPGetFileInfo
	'*Input				- sFileName As String
	'*Return Value		- String
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Function FTPGetFileInfo(ByVal sFileName As String) As String
		
		
		Try
			
			Dim sResultArr As String
			InitializeBeforeStart()
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			' Refuses to run while an earlier operation has left bIsLastOpComplete False; it
			' resets state and then throws E_INVALID_COMMAND_DURING_TRANSFER.
			If Not bIsLastOpComplete Then
				ResetVariables()
				Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Invalid command during transfer")
			End If
			bIsLastOpComplete = False
			sLastop = "Stat"
			
			
			' The file name is appended unquoted, so a name containing spaces goes to the server
			' exactly as given.
			sResultArr = SendCommand("STAT " & sFileName, True)
			If IsFTPError(sResultArr) Then
				bIsLastOpComplete = True
				ResetVariables()
				Throw New FtpException(CType((FTPErrors.SOCK_E_GENERIC + CDbl(Val(sResultArr))), FTPErrors), sFTPError)
			End If
			'reset internal variables
			ResetVariables()
			' The result is the whole STAT reply text found in sGlobalControl, not a parsed
			' structure.
			FTPGetFileInfo = sGlobalControl
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				FTPGetFileInfo = Nothing
				' A thread abort yields Nothing to the caller.
				Exit Function
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Function
	'******************************************************************************/
	'*Function Name		- RecurseFolderDelete
	'*Input				- sFolderName As String
	'					 Delete all the subFolders and File inside the passsed directory.
	'					 After deleting directory will not be there on the file system.
    '*Return Value		- None
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Sub RecurseFolderDelete(ByVal sFolderName As String)
		Try
			Dim iDirCount As Integer
			' Deletion is depth-first: everything under sFolderName goes before RemoveFTPDirectory
			' deletes the folder itself. For /a holding file x and folder b, listed in that order,
			' the calls are FileDelete /a/x, then the recursive call for /a/b, then
			' RemoveFTPDirectory /a.
			Dim objDirList As New cFTPDirList
			InitializeBeforeStart()
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			'variables updated:
			'bIsLastOpComplete
			bIsLastOpComplete = True
			
			' bIsLastOpComplete is set True before each nested call and False after it. A callee
			' that, like FTPGetFileInfo, requires a completed last operation therefore accepts the
			' call, while the deletion as a whole still counts as running.
			objDirList = GetDirectoryListing(sFolderName)
			bIsLastOpComplete = False
			
			' Items are 1-based, from 1 to Count; for an empty folder the loop is skipped and only
			' the folder removal runs.
			For iDirCount = 1 To objDirList.Count()
				
				'Dir is diectory and not a "." and ".."
				If objDirList.Item(iDirCount).m_bDirectory And objDirList.Item(iDirCount).m_sFileName <> "." And objDirList.Item(iDirCount).m_sFileName <> ".." Then
					
					' Child paths are built as the entry's parent directory, a slash, then its
					' name. The directory test comes first, so the link branch is reached only by
					' entries that are not taken for recursion.
					RecurseFolderDelete(objDirList.Item(iDirCount).m_sParentDir & "/" & objDirList.Item(iDirCount).m_sFileName)
					
				ElseIf objDirList.Item(iDirCount).m_bIsLink Then 
					' A link is removed itself, and its target path is left untouched.
					bIsLastOpComplete = True
					FileDelete(objDirList.Item(iDirCount).m_sParentDir & "/" & objDirList.Item(iDirCount).m_sFileName)
					bIsLastOpComplete = False
					'It is file , Delete the file.
				ElseIf Not objDirList.Item(iDirCount).m_bDirectory Then 
					
					' Handles plain files; "." and ".." are directories, so they fall through all
					' three branches unless they are flagged as links.
					bIsLastOpComplete = True
					FileDelete(objDirList.Item(iDirCount).m_sParentDir & "/" & objDirList.Item(iDirCount).m_sFileName)
					bIsLastOpComplete = False
				End If
			Next 
			bIsLastOpComplete = True
			' The folder is removed only after the loop has emptied it.
			RemoveFTPDirectory(sFolderName)
			bIsLastOpComplete = False
			
			'reset internal variables
			ResetVariables()
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				Exit Sub
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Sub
	'****************************************************************************/
	'*Function Name		- GetFileSize
	'*Input				- sFileName As String
	'*Return Value		- Long
	'*Date				- 8/9/2k5
	'******************************************************************************/
	Public Function GetFileSize(ByVal sFileName As String) As Long
		Try
			Dim sResultArr As String
			Dim sArrSize() As String
			InitializeBeforeStart()
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			bIsLastOpComplete = False
			sResultArr = SendCommand("SIZE " & sFileName, True)
			If IsFTPError(sResultArr) Then
				Throw New FtpException(FTPErrors.E_COULD_NOT_GETFILESIZE, "Could not get file size")
			End If
			' A SIZE reply such as "213 1048576" splits on spaces into "213" and "1048576";
			' element 1 goes through Val, giving 1048576.
			sArrSize = sGlobalControl.Split(New Char() {" "c})
			GetFileSize = Val(sArrSize(1))
			
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				GetFileSize = -1 'there was an error
				' -1 on a thread abort tells the caller that no size was read.
				Exit Function
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Function
	'****************************************************************************/
	'*Function Name		- GetSystemType
	'*Input				- none
	'*Return Value		- FTPSystemType
	'*Date				- 8/9/2k
	'******************************************************************************/
	Public Function GetSystemType() As FTPSystemType
		
		Dim sResultArr As String
		
		Try
			
			sLastop = "Syst"
            tmrKeepAlive.Stop()
			iKeepAliveSecs = 0
			bIsLastOpComplete = False
			sResultArr = SendCommand("SYST", True)
			If IsFTPError(sResultArr) Then
				Throw New FtpException(FTPErrors.E_COULD_NOT_GETFILESIZE, "Could not get file size")
			End If
			
			' Matches are case-insensitive substring tests in a fixed order (UNIX, Windows,
			' Netware, VMS Multinet), and the first hit wins. "215 UNIX Type: L8" yields UNIX, and
			' a reply naming both UNIX and Windows also yields UNIX.
			If sGlobalControl.ToUpper.IndexOf("UNIX".ToUpper) > -1 Then
				'reset internal variables
				ResetVariables()
				
				GetSystemType = FTPSystemType.UNIX
				Exit Function
			End If
			If sGlobalControl.ToUpper.IndexOf("Windows".ToUpper) > -1 Then
				'reset internal variables
				ResetVariables()
				
				GetSystemType = FTPSystemType.Windows
				Exit Function
			End If
			If sGlobalControl.ToUpper.IndexOf("Netware".ToUpper) > -1 Then
				'reset internal variables
				ResetVariables()
				
				GetSystemType = FTPSystemType.Netware
				Exit Function
			End If
			If sGlobalControl.ToUpper.IndexOf("VMS Multinet".ToUpper) > -1 Then
				'reset internal variables
				ResetVariables()
				
				GetSystemType = FTPSystemType.VMS_Multinet
				Exit Function
			End If
			
			'reset internal variables
			ResetVariables()
			
			' A reply naming none of the four gives Unknown, as does a thread abort.
			GetSystemType = FTPSystemType.Unknown
			
			
		Catch excExcep As System.Exception
			
			ResetVariables()
			
			If excExcep.GetType.Equals(GetType(FtpException)) Then
				Throw excExcep
			ElseIf excExcep.GetType.Equals(GetType(System.Net.Sockets.SocketException)) Then 
				Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, excExcep.Message)
			ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then 
				'do nothing - the user aborted the transfer
				GetSystemType = FTPSystemType.Unknown
				Exit Function
			Else
				Throw New Exception(excExcep.Message)
			End If
		End Try
	End Function
	''' <summary>
	''' Overrides the constructor's keep-alive defaults (on, 20 seconds, PWD); the values are stored
	''' without checks.
	''' </summary>
	Public Sub SetFTPKeepAliveSettings(ByVal bKeepAliveParam As Boolean, ByVal iKeepAliveIntervalSeconds As Integer, ByVal sKeepAliveCommand As String)
		m_bKeepAlive = bKeepAliveParam
		m_iKeepAliveInterval = iKeepAliveIntervalSeconds
		m_sKeepAliveCommand = sKeepAliveCommand
	End Sub
	
	''' <summary>
	''' Stores the offset in minutes together with the flag passed with it; no time is adjusted
	''' here.
	''' </summary>
	Public Sub SetTimeBias(ByVal iMinutes As Integer, ByVal bTimeBiasSucceded As Boolean)
		m_bTimeBiasSucceded = bTimeBiasSucceded
		m_iTimeBiasMinutes = iMinutes
	End Sub
	

    Public Sub New()

        MyBase.New()
    
        ' Both sockets start as unconnected IPv4 TCP sockets, and bIsLastOpComplete starts True so
        ' the first command is not refused as arriving during a transfer.
        sckControlSock = New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
			
        sckDataSock = New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
			
        bIsLastOpComplete = True
        ' A Windows Forms timer raises Tick through a message loop, so keep-alive ticks need one
        ' running; the 1000 ms interval matches a per-second counter.
        tmrKeepAlive = New System.Windows.Forms.Timer()
        tmrKeepAlive.Interval = 1000 '1 sec
        iKeepAliveSecs = 0
        bKeepAlive = False
        m_sCurrentDirectory = Nothing
        ' m_bKeepAlive defaults to on, while bKeepAlive, a separate field, starts False.
        m_bKeepAlive = True
        m_iKeepAliveInterval = 20
        m_sKeepAliveCommand = "PWD"
			
        ' The retry count and the timeout both come from GetAppKeyValueForLoginRetry, selected by
        ' different AFMRegData keys.
        iRetries = modUtilFuns.GetAppKeyValueForLoginRetry(modUtilFuns.AFMRegData.LOGINRETRY)
        iTimeout = modUtilFuns.GetAppKeyValueForLoginRetry(modUtilFuns.AFMRegData.TIMEOUT)
    End Sub

	    ''' <summary>
	    ''' Maps an error number to a thrown FtpException, marking the last operation complete
	    ''' first. Positive numbers use the first Select, while zero and negatives above -2147220992
	    ''' use the second. Anything at or below that bound returns without throwing, as does 40006
	    ''' when both sockets are connected.
	    ''' </summary>
	    Private Sub ErrHandler(ByVal nErrno As Long, ByVal sDescription As String)
        Dim i As Long
       
        i = nErrno
        Dim excExcep As New Exception
        bIsLastOpComplete = True
			
        If nErrno > 0 Then
				
            Select Case i
                Case 53
                    Throw New FtpException(FTPErrors.E_FILE_NOT_FOUND, "Local file not found")
                Case 40006
                    ' The data socket is checked first, then the control socket; whichever is
                    ' found disconnected is closed before the throw, so at most one socket is
                    ' closed per call.
                    If Not sckDataSock.Connected Then
                        sckDataSock.Close()
                        Throw New FtpException(CType(40006, FTPErrors), "Control socket not connected ")
                    End If
                    If Not sckControlSock.Connected Then
								   
                        sckControlSock.Close()
                        Throw New FtpException(CType(40006, FTPErrors), "Data socket not connected ")
                    End If
                Case Else
                    ' Uses the current Err object's number and description rather than nErrno and
                    ' sDescription.
                    Throw New FtpException(Err.Number, Err.Description)
            End Select
				
        ElseIf nErrno > -2147220992 Then
            Select Case i
                Case FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER
                    'E_NOT_READY!
                    Throw New FtpException(FTPErrors.E_INVALID_COMMAND_DURING_TRANSFER, "Previous command not complete.Aborting last command")
                Case FTPErrors.E_TIME_OUT

                    'E_TIMEOUT!
                    If sckControlSock.Connected Then
                        Dim sRet As String
                        sRet = SendCommand("ABOR", True)
                    End If
                    Throw New FtpException(FTPErrors.E_TIME_OUT, "Command Timed out")
                Case FTPErrors.E_INVALID_HOST_NAME

                    'E_INVALID_HOST_NAME!
                    Throw New FtpException(FTPErrors.E_INVALID_HOST_NAME, "Invalid host name")
                Case FTPErrors.E_TRANSFER_TIME_OUT

                    'E_TRANSFER_TIMEOUT!
                    Dim sRet As String
                    ' On a transfer timeout, ABOR is sent whatever the control socket's state, and
                    ' then the data socket is closed if it is still connected.
                    sRet = SendCommand("ABOR", True)
                    If sckDataSock.Connected Then
                        sckDataSock.Close()
                    End If
                    Throw New FtpException(FTPErrors.E_TRANSFER_TIME_OUT, "Transfer operation timed out")
                Case FTPErrors.E_SAME_FILE_SIZE

                    'E_SAME_FILE_SIZE!
                    Throw New FtpException(FTPErrors.E_SAME_FILE_SIZE, "Files are of same size")
                ' These two cases compare literal numbers rather than FTPErrors members, but they
                ' throw the matching members.
                Case -2147220974

                    'E_INVALID_ID_OR_PASSWORD
                    Throw New FtpException(FTPErrors.E_INVALID_ID_OR_PASSWORD, "Invalid User name or Password")
                    
                Case -2147220954
                    'E_PERMISSION_DENIED
                    Throw New FtpException(FTPErrors.E_PERMISSION_DENIED, sFTPError)
                Case Else
                    ' Any other code in this range is thrown as given, with the caller's
                    ' description.
                    Throw New FtpException(nErrno, sDescription)
            End Select
        End If
			
    End Sub
    ''' <summary>
    ''' Fills bytSv4controls or bytSv5controls according to m_iSocksType and returns no value, so
    ''' callers read those fields afterwards. The port splits into big-endian bytes: 21 gives 0 and
    ''' 21, and 2121 gives 8 and 73 (8 × 256 = 2048, remainder 73).
    ''' </summary>
    Private Function CreatePacket(ByVal sHostNm As String)
        Dim iIntHigh, iIntLow As Integer

        Dim sSaveIP(3) As String

        Try

            iIntHigh = m_iPort \ 256
            iIntLow = m_iPort Mod 256

            'build sock4 packet
            If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then 'when we connect using IP address, there is no need for a DNS lookup (which is diabled on some servers)

                ' SOCKS 4 needs an IPv4 target, so a name is resolved locally to its first
                ' address. The 9-byte request is version 4, command 1 (connect), port high and
                ' low, four address bytes, then a 0 that ends an empty user ID.
                ReDim bytSv4controls(8)
                'build socks4 packet
                If Not IsIPAddress(sHostNm) Then sHostNm = System.Net.Dns.GetHostByName(sHostNm).AddressList(0).ToString
                sSaveIP = BreakIPAddress(sHostNm)
                bytSv4controls(0) = 4
                bytSv4controls(1) = 1
                bytSv4controls(2) = iIntHigh
                bytSv4controls(3) = iIntLow
                bytSv4controls(4) = Val(sSaveIP(0))
                bytSv4controls(5) = Val(sSaveIP(1))
                bytSv4controls(6) = Val(sSaveIP(2))
                bytSv4controls(7) = Val(sSaveIP(3))
                bytSv4controls(8) = 0
                ReDim Preserve bytSv4controls(8)
            End If
            'build sock4a packet
            If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                ReDim bytSv4controls((System.Text.Encoding.ASCII.GetBytes(sHostNm)).Length + 9)
                Dim sSaveIP1(2) As Byte
                bytSv4controls(0) = 4
                bytSv4controls(1) = 1
                bytSv4controls(2) = iIntHigh
                bytSv4controls(3) = iIntLow
                bytSv4controls(4) = 0
                bytSv4controls(5) = 0
                bytSv4controls(6) = 0
                bytSv4controls(7) = 1
                bytSv4controls(8) = 0
                Array.Copy(System.Text.Encoding.ASCII.GetBytes(sHostNm), 0, bytSv4controls, 9, (System.Text.Encoding.ASCII.GetBytes(sHostNm)).Length)
                bytSv4controls((System.Text.Encoding.ASCII.GetBytes(sHostNm)).Length + 9) = 0
                ReDim Preserve bytSv4controls(8 + (System.Text.Encoding.ASCII.GetBytes(sHostNm)).Length + 1)

            End If
            'build socks5 packet
            If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                ' Sized with indexes 0 to name length + 7, which is enough for the domain-name
                ' form filled in the catch block.
                ReDim bytSv5controls((System.Text.Encoding.ASCII.GetBytes(sHostNm)).Length + 7)
                Dim sSaveIP1(2) As Byte
                
                Try
                    ' The name is resolved locally and the IPv4 address form is sent; a name that
                    ' only the proxy can resolve is sent as a domain name below.
                    If Not IsIPAddress(sHostNm) Then sHostNm = System.Net.Dns.GetHostByName(sHostNm).AddressList(0).ToString
                    sSaveIP = BreakIPAddress(sHostNm)
                    ' IPv4 form: version 5, command 1 (connect), reserved 0, address type 1, four
                    ' address bytes, then port high and low. Preserving to bound 9 keeps these 10
                    ' bytes and drops byte 10.
                    bytSv5controls(0) = 5
                    bytSv5controls(1) = 1
                    bytSv5controls(2) = 0
                    bytSv5controls(3) = 1
                    bytSv5controls(4) = sSaveIP(0)
                    bytSv5controls(5) = sSaveIP(1)
                    bytSv5controls(6) = sSaveIP(2)
                    bytSv5controls(7) = sSaveIP(3)

                    bytSv5controls(8) = iIntHigh
                    bytSv5controls(9) = iIntLow
                    bytSv5controls(10) = 0
                    ReDim Preserve bytSv5controls(9)
					
                Catch excSocket As System.Net.Sockets.SocketException

                    ' Address type 3: the name's length, the name, then the two port bytes.
                    bytSv5controls(0) = 5
                    bytSv5controls(1) = 1
                    bytSv5controls(2) = 0
                    bytSv5controls(3) = 3
                    ' Only a SocketException from name resolution leads here. For "host" the
                    ' request is 5, 1, 0, 3, 4, the four name bytes, then port high and low: 11
                    ' bytes, indexes 0 to 10, which the preserve to 6 + 4 keeps exactly.
                    bytSv5controls(4) = System.Text.Encoding.ASCII.GetBytes(sHostNm).Length
                    Array.Copy(System.Text.Encoding.ASCII.GetBytes(sHostNm), 0, bytSv5controls, 5, System.Text.Encoding.ASCII.GetBytes(sHostNm).Length)
                    bytSv5controls(5 + System.Text.Encoding.ASCII.GetBytes(sHostNm).Length) = iIntHigh
                    bytSv5controls(6 + System.Text.Encoding.ASCII.GetBytes(sHostNm).Length) = iIntLow
                    ReDim Preserve bytSv5controls(6 + System.Text.Encoding.ASCII.GetBytes(sHostNm).Length)

                End Try
            End If
					
        Catch excExcep As System.Exception
			
            ' ResetVariables runs before any rethrow; after a thread abort, the buffers are left
            ' as far as they were filled.
            ResetVariables()
			
            If excExcep.GetType.Equals(GetType(FtpException)) Then
                Throw excExcep
            ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Exit Function
            Else
                Throw New Exception(excExcep.Message)
            End If
        End Try
		
    End Function


	Private Function BreakIPAddress(ByVal sHostNm As String) As String()
        Dim iPeriodLoc As Short
        Dim sIP1 As String
        Dim sIP2 As String
        Dim sIP3 As String
        Dim sIP4 As String
        Dim sRetIParr(3) As String
        Try

            If IsIPAddress(sHostNm) Then
                iPeriodLoc = InStr(1, sHostNm, ".")
                sIP1 = Left(sHostNm, iPeriodLoc - 1)
                ' Right keeps only the text after the period, so each pass drops one part from the
                ' front; the fourth part is whatever remains.
                sHostNm = Right(sHostNm, Len(sHostNm) - iPeriodLoc)
                iPeriodLoc = InStr(1, sHostNm, ".")
                sIP2 = Left(sHostNm, iPeriodLoc - 1)
                sHostNm = Right(sHostNm, Len(sHostNm) - iPeriodLoc)
                iPeriodLoc = InStr(1, sHostNm, ".")
                sIP3 = Left(sHostNm, iPeriodLoc - 1)
                sHostNm = Right(sHostNm, Len(sHostNm) - iPeriodLoc)
                sIP4 = sHostNm

                sIParrs(0) = sIP1
                sIParrs(1) = sIP2
                sIParrs(2) = sIP3
                sIParrs(3) = sIP4

            End If
            sRetIParr(0) = sIP1
            sRetIParr(1) = sIP2
            sRetIParr(2) = sIP3
            sRetIParr(3) = sIP4

            Return sRetIParr
        Catch excExcep As System.Exception
            ResetVariables()
            If excExcep.GetType.Equals(GetType(FtpException)) Then
                Throw excExcep
            ElseIf excExcep.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                Exit Function
            Else
                Throw New Exception(excExcep.Message)
            End If
        End Try
    End Function


End Class
End Namespace
