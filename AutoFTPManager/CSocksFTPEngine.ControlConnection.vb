Imports AutoFTPManager.Ras
Imports System.Threading
Imports System.Timers
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Text
Imports System.IO
Imports System.IntPtr
Imports ftpconnection
Imports AutoFTPManager


Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Events
    '*

    'Event raised when a Ras Connection changes its connection state

    'Event raised when the FTP engine has sent a command to the FTP server

    'Event raised when a reply has arrived on the control socket

    'Event raised when bytes have been transferred


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function Name :  m_oRasDial_RasMessage
    'Purpose       :  Raise a Ras Connect message event. This event is used to monitor
    ' the Ras connection state changes
    'Arguments     :  ConnectionState - The state of the current connection
    '                 sMessage - The message from Ras. This is returned from RasMessage in
    '                            the inherited class
    'Return type   :   Nothing
    'Date/Time     :   27-01-01 9.20 AM
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub m_oRasDial_RasMessage(ByVal ConnectionState As Ras.RASCONNSTATE, ByVal sMessage As String, ByVal dwError As UInteger) Handles m_oRasDial.RasMessage

        RaiseEvent eRasEvent(ConnectionState, sMessage, dwError)
        gsRasConnectionMessage = sMessage

        ' Only the connected state sets iResponse; other states are passed on through the event
        ' alone.
        Select Case ConnectionState
            Case Ras.RASCONNSTATE.RASCS_Connected
                iResponse = 999
        End Select

        ' dwError is unsigned, so this is true for any nonzero error. iResponse is set here too,
        ' so a wait on the dial ends on failure as well as on connection.
        If Val(dwError.ToString) > 0 Then
            iResponse = 999
            iErrFlag = 888
        End If


    End Sub
    '********************************************************************
    'Function name      : GetSock5AuthBytArr
    'Descriptions       : This function returns the byte array for Sock version 5 authentication
    'Parameters         :  [in]sSOCK5UserName,[in]sSOCK5UserPassWord
    'Return Type        :  byte()
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetSock5AuthBytArr(ByVal sSOCK5UserName As String, ByVal sSOCK5UserPassWord As String) As Byte()

        Dim bytAuthArr() As Byte
        ' ReDim takes the upper bound, so the array holds name length + password length + 3 bytes:
        ' version 1, name length, name, password length, password. For name "ab" and password
        ' "xyz" the bytes are 1, 2, a, b, 3, x, y, z.
        ReDim bytAuthArr(1 + 1 + sSOCK5UserName.Length + sSOCK5UserPassWord.Length)

        bytAuthArr(0) = 1
        ' CByte throws OverflowException for a name over 255 characters, and the same holds for
        ' the password length below.
        bytAuthArr(1) = CByte(sSOCK5UserName.Length)
        Array.Copy(System.Text.Encoding.ASCII.GetBytes(sSOCK5UserName), 0, bytAuthArr, 2, System.Text.Encoding.ASCII.GetBytes(sSOCK5UserName).Length)
        bytAuthArr(System.Text.Encoding.ASCII.GetBytes(sSOCK5UserName).Length + 2) = CByte(System.Text.Encoding.ASCII.GetBytes(sSOCK5UserPassWord).Length)
        Array.Copy(System.Text.Encoding.ASCII.GetBytes(sSOCK5UserPassWord), 0, bytAuthArr, System.Text.Encoding.ASCII.GetBytes(sSOCK5UserName).Length + 3, System.Text.Encoding.ASCII.GetBytes(sSOCK5UserPassWord).Length)

        Return bytAuthArr


    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function name  : ControlSock5Auth
    'Descriptions   : 'This routine is a callBack routine for the control channel SOCK v5 authentication reply data
    'arrival event
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ControlSock5Auth(ByVal ar As IAsyncResult)
        Dim iControlBytesReceived As Integer
        iControlBytesReceived = sckControlSock.EndReceive(ar)
        ' Byte 1 of the reply is the authentication status, where 0 means success. Both branches
        ' set iResponse, so a waiting caller is released either way, and only iErrFlag tells a
        ' failure apart.
        If bytControlArrs(1) = 0 Then
            iResponse = 555
        Else
            iResponse = 555
            iErrFlag = FTPErrors.SOCK_E5_AF
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function name  : DataSock5Auth
    'Descriptions   : 'This routine is a callBack routine for the Data channel SOCK v5 authentication reply data
    'arrival event
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub DataSock5Auth(ByVal ar As IAsyncResult)
        Dim iDataBytesReceived As Integer
        iDataBytesReceived = sckDataSock.EndReceive(ar)

        ' Same rule as ControlSock5Auth, applied to the reply on the data socket.
        If bytDataArrs(1) = 0 Then
            iResponse = 555
        Else
            iResponse = 555
            iErrFlag = FTPErrors.SOCK_E5_AF
        End If

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function name      : ResetVariables
    'Descriptions       : This function initialize all the instance level variable
    'Parameters         :
    'Return Type        :     object
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function ResetVariables()

        bIsSockClosed = False
        bIsLastOpComplete = True
        bIsFileOpened = False
        iTimer = 0
        bSock5Complete = False
        ' The timer is restarted with a one-second tick only when m_bKeepAlive is set, and its
        ' second count starts again from zero.
        tmrKeepAlive.Stop()
        tmrKeepAlive.Interval = 1000
        If m_bKeepAlive Then
            tmrKeepAlive.Start()

        End If
        iKeepAliveSecs = 0

        bKeepAlive = False
        bTimeOutOccurred = False
        bTransTimeOutOccurred = False

        ' dtPrevious is the start time for the speed figure in RaiseSpeedEvent.
        dtPrevious = Now

        lTotByte = 0
        lGlobalFileSize = 0
        sListing = ""
        sGlobalFileName = ""
        bAborted = False
        bIsAbortCommand = False

        ' ReDim sets upper bounds, giving 32 and 11 zeroed bytes.
        ReDim bytSv4controls(31)
        ReDim bytSv5controls(10)

        If Not oFileStream Is Nothing Then
            oFileStream.Close()
            oFileStream = Nothing
        End If

        ' Only the data socket is closed; the control connection stays open.
        If Not sckDataSock Is Nothing Then
            sckDataSock.Close()
        End If

        ' A dial-up connection is hung up here as well, so every path that resets state also ends
        ' the RAS link.
        If Not m_oRasDial Is Nothing Then
            m_oRasDial.HandUp()
        End If

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function Name :   IsIOException
    'Purpose       :   Checks whether the exception is IO
    'Calling       :   None
    'Input         :   err.Exception
    'Output        :   True if IO exception
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function IsIOException(ByVal GotException As System.Exception) As Boolean
        ' Types are compared exactly, so subclasses other than those listed return False. The last
        ' test matches only that exact message text.
        If GotException.GetType().Equals(GetType(System.IO.IOException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.DirectoryNotFoundException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.EndOfStreamException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.FileLoadException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.FileNotFoundException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.InternalBufferOverflowException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.PathTooLongException)) Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.UnauthorizedAccessException)) Then
            Return True
        ElseIf GotException.Message = "Illegal characters in path." Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Lines that came in the same read after a complete reply (a short listing's "226" right
    ''' behind its "150"); the next ReadLine takes them before reading the socket again.
    ''' </summary>
    Private m_sReplyReadAhead As String = ""

    Overloads Private Function ReadLine(Optional ByVal bClearMes As Boolean = False) As String
        'read untill reach CR+LF
        'return only one line instead of whole data
        Dim bytChar() As Byte
        Dim iRetrValue As Integer
        Dim sBuffer As String
        Dim sReply As String() ' Array retained in case a multiline reply is required
        Dim NL As Char
        Dim i As Integer

        NL = ControlChars.Lf

        ReDim bytChar(CONTROL_BYTE_ARRAY_SIZE)
        sBuffer = m_sReplyReadAhead
        m_sReplyReadAhead = ""
        ' Reading stops at the first Receive that returns less than a full buffer, so a reply that
        ' exactly fills the buffer makes the loop wait for another Receive.
        If Not sBuffer.EndsWith(NL) Then
        Do
            Array.Clear(bytChar, 0, CONTROL_BYTE_ARRAY_SIZE)
            iRetrValue = sckControlSock.Receive(bytChar, bytChar.Length, 0)
            sBuffer = sBuffer & System.Text.Encoding.Default.GetString(bytChar, 0, iRetrValue)
            If iRetrValue < bytChar.Length Then Exit Do
        Loop
        End If
        ' The first final line ("nnn " and text) ends this reply; the lines after it are kept.
        sReply = sBuffer.Split(NL)
        For i = 0 To sReply.Length - 3
            If sReply(i).Length > 3 AndAlso IsNumeric(sReply(i).Substring(0, 3)) AndAlso sReply(i).Substring(3, 1) = " " Then
                m_sReplyReadAhead = sBuffer.Substring(String.Join(NL, sReply, 0, i + 1).Length + 1)
                sBuffer = sBuffer.Substring(0, sBuffer.Length - m_sReplyReadAhead.Length)
                Exit For
            End If
        Next
        ' Splitting on LF leaves a CR on each line and an empty last element when the reply ends
        ' with LF, so with more than two parts the second-to-last element is the last complete
        ' line. For "230-Hi\r\n230 OK\r\n" the parts are "230-Hi\r", "230 OK\r" and "", which
        ' gives "230 OK\r".
        sReply = sBuffer.Split(NL)
        sGlobalControl = sGlobalControl & sBuffer

        If sReply.Length > 2 Then
            sBuffer = sReply(sReply.Length - 2)
        Else
            sBuffer = sReply(0)
        End If
        Try
            ' A space after the three-digit code marks the final line of a reply; anything else,
            ' such as "-", means more lines follow, and the next read is appended to
            ' sGlobalControl. A line shorter than four characters throws here and is only logged,
            ' and that short text is returned. This includes the empty string left when Receive
            ' returns no bytes.
            If Not sBuffer.Substring(3, 1).Equals(" ") Then
                Return ReadLine(True)
            End If
        Catch ex As Exception
            DebugWriteLine("Error occured in ReadLine of FTP class. Error : " & ex.Message, False)
        End Try
        Return sBuffer


    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function Name :   GetReply
    'Purpose       :   Get 1 line of Control connection data
    'Calling       :   Many
    'Input         :   Socktype
    'Output        :   sData
    'Date/Time     :   20-12-00 18.00
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetReply() As String
        ' sGlobalControl collects every chunk read, including chunks read by recursive ReadLine
        ' calls. The returned text is therefore the whole reply with CRLF pairs removed, not only
        ' its last line.
        sGlobalControl = ""

        Try
            Call ReadLine()
        Catch ex As ThreadAbortException
            ' The runtime re-raises a ThreadAbortException at the end of this catch, so this read
            ' only drains pending reply bytes before the abort goes on.
            If sckControlSock.Available > 0 Then
                Call ReadLine()
            End If
        End Try

        sGlobalControl = sGlobalControl.Replace(ControlChars.CrLf, "")
        RaiseEvent eCtrlMsgArrival(sGlobalControl)
        Return sGlobalControl
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function name      : Login
    '''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Login()
        ' Each connection type calls its own FTPConnect overload with the stored settings.
        Select Case m_iSocksType
            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
                FTPConnect(m_sHostName, m_sUserName, m_sPassWord, m_iPort, m_sProfileName, m_bActive, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4
                FTPConnect(m_sHostName, m_sUserName, m_sPassWord, m_sProxyHost, m_iPort, m_iProxyPort, m_sProfileName, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4A
                FTPConnect(True, m_sHostName, m_sUserName, m_sPassWord, m_sProxyHost, m_iPort, m_iProxyPort, m_sProfileName, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5
                FTPConnect(m_sHostName, m_sUserName, m_sPassWord, m_sProxyHost, m_bUseSock5Auth, m_iPort, m_iProxyPort, m_sSOCK5UserName, m_sSOCK5UserPassWord, m_sProfileName, False)

            Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP
                FTPConnect(m_sHostName, m_sUserName, m_sPassWord, m_bAutoDialup, m_sDialConnectionString, m_iPort, m_sProfileName, m_bActive, False)
        End Select
    End Sub

    Private Sub RetryLogin()
        If Not IsConnected() Then
            m_bLoggedIn = False
            ' When the control connection was lost during a Cwd, the call fails with
            ' E_CONTROL_CONNECTION_CLOSED instead of logging in again.
            If sLastop = "Cwd" Then
                Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control Connection Closed")
            End If
        End If

        ' Login also runs when the socket is still connected but m_bLoggedIn was cleared.
        If Not m_bLoggedIn Then
            Login()
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''
    'Function name      : ConvertFTPStringToDate
    'Descriptions       :
    'Parameters         : [in] sDateTimeString
    'Return Type        : Date

    Private Function ConvertFTPStringToDate(ByVal sDateTimeString As String) As Date
        Dim sDateParts() As String
        Dim sDatePart As String
        Dim sMonthString As String
        Dim iMonth As Int16
        Dim iYear As Integer
        Dim iDay As Int16
        Dim iHrs As Int16
        Dim iMins As Int16
        Dim dDateTime As Date
        Dim arrsTok() As String

        Dim arrsTimeTok() As String
        Try
            ' The expected form is "day Mon year hh:mm" with single spaces, e.g. "05 Mar 2001
            ' 14:07" gives 5 March 2001 14:07. Extra spaces give empty tokens and shift the
            ' fields.
            arrsTok = sDateTimeString.Split(" ")

            sDatePart = (arrsTok(0) & " " & arrsTok(1) & " " & arrsTok(2)).Trim

            sDateParts = sDatePart.Split(" ")

            arrsTimeTok = arrsTok(3).Trim.Split(":")

            sMonthString = sDateParts(1)
            ' Month names are matched case-sensitively in English. An unmatched name leaves iMonth
            ' at 0, so the Date constructor throws and Now is returned.
            Select Case sMonthString
                Case "Jan"
                    iMonth = 1
                Case "Feb"
                    iMonth = 2
                Case "Mar"
                    iMonth = 3
                Case "Apr"
                    iMonth = 4
                Case "May"
                    iMonth = 5
                Case "Jun"
                    iMonth = 6
                Case "Jul"
                    iMonth = 7
                Case "Aug"
                    iMonth = 8
                Case "Sep"
                    iMonth = 9
                Case "Oct"
                    iMonth = 10
                Case "Nov"
                    iMonth = 11
                Case "Dec"
                    iMonth = 12
            End Select

            iDay = Val(sDateParts(0))
            iYear = Val(sDateParts(2))


            iHrs = Val(arrsTimeTok(0))
            iMins = Val(arrsTimeTok(1))

            dDateTime = New Date(iYear, iMonth, iDay, iHrs, iMins, 0)

            ConvertFTPStringToDate = dDateTime


        Catch ex As Exception
            ' Any parse failure gives the current time rather than an error.
            ConvertFTPStringToDate = Now
        End Try
    End Function

    Private Function GetIPAddress(ByVal sHostName As String) As String
        ' The first resolved address is used; port 80 only fills the endpoint and is not part of
        ' the result.
        Dim hostadd As System.Net.IPAddress = System.Net.Dns.Resolve(sHostName).AddressList(0)

        Dim remoteep As System.Net.EndPoint = New System.Net.IPEndPoint(hostadd, 80)

        Return CType(remoteep, System.Net.IPEndPoint).Address.ToString
    End Function


    '********************************************************************************
    'Function Name :  GetPortString
    'Purpose       :   This function returns the data port for the client in FTP acceptable form
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetPortString(ByVal sIPAddress As String) As String

        Dim sReturnString As String
        Dim arrsTok() As String
        ' A four-part dotted address is expected. The data port goes out as two bytes, port =
        ' iPortUpper * 256 + iPortLower, so 20481 is sent as 80,1. Both must be set before this
        ' call. Str puts a leading space before positive numbers, and Trim removes it.
        arrsTok = sIPAddress.Split(".")

        sReturnString = "PORT " & arrsTok(0) & "," & arrsTok(1) & "," & arrsTok(2) & "," & arrsTok(3) & "," & Trim(Str(iPortUpper)) & "," & Trim(Str(iPortLower))

        GetPortString = sReturnString

    End Function

    Dim iLastPort As Integer
    Private Function GetFreePort() As Integer


        ' The first call picks a random port from 20000 to 60000 inclusive, since Rnd is below 1
        ' and Int gives 0 to 40000. Later calls step up by one from there.
        If iLastPort = 0 Then
            Randomize()

            iLastPort = CInt(Int(((60000 - 20000 + 1) * Rnd()) + 20000))
        Else
            iLastPort = iLastPort + 1

        End If

        Return iLastPort

    End Function

    Private Function IsFTPError(ByVal sFTPReturnString As String) As Boolean

        ' Replies starting with 4 or 5 count as errors except after an abort, when they are not
        ' reported. The text is kept in sFTPError.
        If (Left(sFTPReturnString, 1) = "4" Or Left(sFTPReturnString, 1) = "5") And Not bAborted Then
            'system is busy or timed out
            'permanent error eg. error in interpreting parameters
            'password incorrect. Auth requirements
            sFTPError = sFTPReturnString
            Return True
        Else
            Return False
        End If
    End Function

    ''''''''''''''''''''''''''''''''''''
    ' Function Name :   sendCommand()
    ' Purpose       :   Sends commands to the command socket 
    ' Input         :   sCommand - Command to be sent
    '                   bGetReply - True if a reply is required from the server
    ' Output        :   Returns immediately if bGetReply = False, otherwise waits for a
    '                   reply from control socket.
    '                   Sets m_bLoggedIn to false if socket is found to be closed in the reply
    ' Date/Time     :   20-12-00
    ''''''''''''''''''''''''''''''''''''''
    Public Function SendCommand(ByVal sCommand As String, ByVal bGetReply As Boolean) As String


        sCommand = sCommand & ControlChars.CrLf

        Dim bytTemp As Byte() = Encoding.Default.GetBytes(sCommand)

        ' -1 means unset; the defaults are 3 retries and a 400 ms wait between retries.
        If iRetries = -1 Then iRetries = 3
        If iTimeout = -1 Then iTimeout = 400

        Dim i As Integer
        ' The loop runs iRetries + 1 times, so the default of 3 allows four sends.
        For i = 0 To iRetries
            If Not sckControlSock.Connected Then
                m_bLoggedIn = False
                Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, "Control connection closed")
            End If


            Try
                sckControlSock.Send(bytTemp, bytTemp.Length, 0)
                ' Any command text containing "PASS" is reported with the password masked, while
                ' the real text is what was sent.
                If Not sCommand.IndexOf("PASS") >= 0 Then
                    sCommand = sCommand.Replace(ControlChars.CrLf, "")
                    RaiseEvent eCommandSent(sCommand)
                Else
                    sCommand = sCommand.Replace(ControlChars.CrLf, "")
                    RaiseEvent eCommandSent("PASS **** (Password hidden)" & ControlChars.CrLf)
                End If
            Catch exSocket As System.Net.Sockets.SocketException
                ' A failed Send is not rethrown. The reply is still read when one was asked for,
                ' and m_bLoggedIn is cleared only if the socket reports itself disconnected.
                If Not sckControlSock.Connected Then
                    m_bLoggedIn = False
                End If
            End Try

            If bGetReply Then
                Try
                    sGlobalControl = GetReply()
                Catch ex As ThreadAbortException
                    'Control reaches here in case of statuscallback abort of a file operation
                End Try
                ' A ThreadAbortException from GetReply is re-raised by the runtime once its catch
                ' ends, so an aborted read never reaches this check.
                If IsFTPError(sGlobalControl) Then
                    ' Only a reply containing 421 anywhere in its text is retried, after waiting
                    ' iTimeout milliseconds; every other reply is returned on the first pass. If
                    ' every pass gets 421, the last 421 text is returned after the loop.
                    If sGlobalControl.IndexOf("421") >= 0 Then
                        System.Threading.Thread.Sleep(iTimeout)
                        Continue For
                    Else
                        Return sGlobalControl
                    End If
                Else
                    Return sGlobalControl
                End If

            Else
                ' Without a reply request, the text left in sGlobalControl by the previous
                ' exchange is returned.
                Return sGlobalControl
            End If
        Next i

        Return sGlobalControl
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Function Name :   RaiseSpeedEvent
    'Purpose       :   This function calculates the transfer speed and raises the required events
    'Input         :   Progress bytes , bIsDownload
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub RaiseSpeedEvent(ByVal iProgressBytes As Long, ByVal bIsDownLoad As Boolean)
        ' The progress event carries lSpeed from the previous call, because the new speed is
        ' worked out after it.
        lTotByte = lTotByte + iProgressBytes
        lBytesForSpeed = lBytesForSpeed + iProgressBytes
        RaiseEvent eBytesCopied(iProgressBytes, lTotByte, lGlobalFileSize, CLng(lSpeed))

        Dim iTimeDiff As Int32

        ' DateDiff counts whole seconds since dtPrevious. For 2,097,152 bytes over 4 seconds the
        ' speed is 2,097,152 / 1024 / 4 = 512 KBps.
        iTimeDiff = DateDiff(DateInterval.Second, dtPrevious, Now)

        '' this part calculates the speed and raises an event for that 

        If iTimeDiff > 0 Then
            lSpeed = lBytesForSpeed / 1024 / iTimeDiff
            lSpeed = System.Math.Round(lSpeed, 2)

            Diagnostics.Debug.WriteLine("Bytes read " & lBytesForSpeed & "Speed greater than 0 ................." & lSpeed & "Time in secs  " & iTimeDiff)
        Else
            ' Under one whole second the elapsed time is taken as 1, so 300 KB read in 0.4 s
            ' reports 300 KBps.
            Diagnostics.Debug.WriteLine("Bytes read " & lBytesForSpeed & "Speed less than 0 ..............." & lSpeed & "Time  in secs " & iTimeDiff)

            'after once downloading the speed is calculate at the end of the download
            'it will be zero if the download time is less than a sec. so overriding it to get good result
            lSpeed = lBytesForSpeed / 1024 / 1
            lSpeed = System.Math.Round(lSpeed, 2)

            ' RaiseSpeedEventInitially runs only while enterCount is 0, which is set to 1 after
            ' the first call.
            If enterCount = 0 Then
                Diagnostics.Debug.WriteLine("In Print for less than 0  Interval - " & iTimeDiff - iTimediffPrev & _
                                    "Speed -" & lSpeed)
                RaiseSpeedEventInitially(iProgressBytes, bIsDownLoad)
                enterCount = 1
            End If



        End If
        
        UpdateProgressBar(iProgressBytes, bIsDownLoad)
        
        ' The main-form update runs only when the whole-second count has grown by at least one
        ' since the last update.
        If iTimeDiff - iTimediffPrev >= 1 Then
            iTimediffPrev = iTimeDiff
            '' taking more that a sec to download
            Diagnostics.Debug.WriteLine("In Print for more than 0 Interval -" & iTimeDiff - iTimediffPrev & _
                        "Speed -" & lSpeed)

            If bIsDownLoad Then
                ' Overflow errors in the form update are ignored, and other errors are only
                ' written to debug output.
                Try
                    If Not gfrm_main Is Nothing Then
                        If sLastop = "Download" Then
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Downloading file : " & sGlobalFileName)
                        ElseIf sLastop = "Rdownload" Then
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Resumed downloading file : " & sGlobalFileName)
                        End If

                    End If
                Catch ex As OverflowException

                Catch ex As Exception
                    Diagnostics.Debug.WriteLine("Error in mBytesArrived : " & ex.Message & " StackTrace : " & ex.StackTrace)
                End Try
            Else
                Try
                    If sLastop = "Upload" Then
                        If lTotByte < lGlobalFileSize Then
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Uploading file : " & sGlobalFileName)
                        Else
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Finished uploading file : " & sGlobalFileName)
                        End If
                    ElseIf sLastop = "Rupload" Then
                        If lTotByte < lGlobalFileSize Then
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Resumed uploading file : " & sGlobalFileName)
                        Else
                            gfrm_main.mBytesArrived(m_sProfileName, iProgressBytes, Trim(Str(lSpeed) & " KBps"), "Finished resumed uploading of file : " & sGlobalFileName)
                        End If
                    End If
                Catch ex As OverflowException

                Catch ex As Exception
                    Diagnostics.Debug.WriteLine("Error in mBytesArrived : " & ex.Message & " StackTrace : " & ex.StackTrace)
                End Try


            End If
           
        End If


    End Sub
    '********************************************************************************************
    'Function Name : GetRemoteCurrentDir
    'Purpose       : Retrieve the current remote directory
    'Calling       : Public-
    'Input         : None
    'Output        : Returns the current remote directory
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetRemoteCurrentDir() As String

        Try
            'Ready to execute
            tmrKeepAlive.Stop()

            ' The keep-alive timer is stopped and its count cleared for the PWD exchange;
            ' ResetVariables restarts it when keep-alive is on.
            iKeepAliveSecs = 0
            Dim sStringReturned As String
            bIsLastOpComplete = False
            sLastop = "Pwd"
            sStringReturned = SendCommand("PWD", True)
            If Not IsFTPError(sStringReturned) Then
                Call GetRemoteDirectory()
                GetRemoteCurrentDir = sParDir
            Else
                ResetVariables()
                ' The error code is SOCK_E_GENERIC plus the leading number of the reply; Val("550
                ' Failed") is 550.
                Throw New FtpException(FTPErrors.SOCK_E_GENERIC + Val(sStringReturned), sStringReturned)
            End If

            ' On success too, ResetVariables closes the data socket and hangs up any dial-up link.
            ResetVariables()

        Catch ex As Exception
            ResetVariables()

            ' FtpException passes through unchanged. A ThreadAbortException is not rethrown here,
            ' but the runtime re-raises it after the catch. Anything else becomes a plain
            ' Exception that keeps only the message.
            If ex.GetType().Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType().Equals(GetType(System.Threading.ThreadAbortException)) Then

            Else
                Throw New Exception(ex.Message)
            End If
        End Try

    End Function


    '*****************************************************************************
    'Function Name: GetReplyInBytes()
    'Purpose: This fucntion gets the replies of sock v4.3 and v5 requests in byte form
    'Calling: FTPConnect()
    'Input: 1.    [in, out] Socket to be read
    '       2.    [in] no of bytes to read
    'Return value: byte[] the reply returned by the read operation has faced readiness of data
    'Initially Issue Date/Time: 05 December 2000, around 00:30
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetReplyInBytes(ByRef sckSocket As System.Net.Sockets.Socket, Optional ByVal BytesToRead As Integer = 0) As Byte()
        Dim bytChar() As Byte
        ReDim bytChar(UPLOAD_BLOCK_SIZE)
        Dim iRetrValue As Integer
        Dim bytReply() As Byte
        ' With BytesToRead 0, 512-byte chunks are read until one comes back short, and bytReply
        ' grows to the total received. A zero-byte Receive makes ReDim(-1), which is an empty
        ' array.
        If BytesToRead = 0 Then
            Do
                System.Array.Clear(bytChar, 0, UPLOAD_BLOCK_SIZE)
                iRetrValue = sckSocket.Receive(bytChar, bytChar.Length, 0)
                If bytReply Is Nothing Then
                    ReDim bytReply(iRetrValue - 1)
                Else
                    ReDim Preserve bytReply(bytReply.Length + iRetrValue - 1)
                End If
                Array.Copy(bytChar, 0, bytReply, bytReply.Length - iRetrValue, iRetrValue)
                If iRetrValue < bytChar.Length Then Exit Do
            Loop
            Return bytReply
        Else
            ' With a count, the buffer is cut to that size and a single Receive is made, which may
            ' return fewer bytes than asked.
            ReDim Preserve bytChar(BytesToRead - 1)
            Array.Clear(bytChar, 0, BytesToRead)
            iRetrValue = sckSocket.Receive(bytChar, bytChar.Length, 0)

            If bytReply Is Nothing Then
                ReDim bytReply(iRetrValue - 1)
            Else
                ReDim Preserve bytReply(bytReply.Length + iRetrValue - 1)
            End If

            Array.Copy(bytChar, 0, bytReply, bytReply.Length - iRetrValue, iRetrValue)
            Return bytReply
        End If

    End Function

    '********************************************************************************************
    'Function Name: Sock4ReplyAndValidate
    'Purpose: This function recieves the reply of Sock v4.3 connect call
    'Calling: FTPConnect()
    'Input: [in, out] Control or data socket
    'Return type: None
    'Initially Issue Date/Time:07 December 2000, around 00:51
    '********************************************************************************************
    Private Sub Sock4ReplyAndValidate(ByRef sckSocket As System.Net.Sockets.Socket)
        Dim bytReply As Byte()

        ' The reply is read as 8 bytes with the status in byte 1. Only the three listed codes
        ' throw, so any other value counts as granted.
        bytReply = GetReplyInBytes(sckSocket, 8)
        Select Case bytReply(1)
            Case SocketReplyCodes.SOCK4_REPLY_REJ
                Call ThrowSockExc(FTPErrors.SOCK_E4_REJ)
            Case SocketReplyCodes.SOCK4_REPLY_FAILCONTACT
                Call ThrowSockExc(FTPErrors.SOCK_E4_FAILCONTACT)
            Case SocketReplyCodes.SOCK4_REPLY_AUTHERR
                Call ThrowSockExc(FTPErrors.SOCK_E4_AUTHERR)
        End Select
    End Sub

    '******************************************************************
    'Function Name :ReadSock5FirstReplyAndValidate
    'Purpose: This fucntion reads the connection reply for Sock v5 negotiation
    'Calling: FTPConnect()
    'Input: [in, out] Control or data socket to be read from
    'Return type: None
    'Initially Issue Date/Time: 10 December 2000, around 00:11
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ReadSock5FirstReplyAndValidate(ByRef sckSocket As System.Net.Sockets.Socket)
        Dim bytReply As Byte()

        bytReply = GetReplyInBytes(sckSocket)
    
        ' Byte 1 is the method the proxy chose. A choice of no authentication clears
        ' m_bUseSock5Auth for this and every later Login.
        If bytReply(1) = ClientAuthenticationType.SOCK5_NO_AUTH Then
            m_bUseSock5Auth = False
        End If
    End Sub

    '****************************************
    'Function Name : ReadSock5SecondReplyAndValidate
    'Purpose: This function reads the second reply for Sock v5 and also validates this reply
    'Calling: FTPConnect()
    'Input: [in, out] Control or data socket to be read from
    'Return type: None
    'Initially Issue Date/Time: 08 December 2000, around 01:26
    '**************************************************************************************************
    Private Sub ReadSock5SecondReplyAndValidate(ByRef sckSocket As System.Net.Sockets.Socket)
        Dim bytReply As Byte()
        bytReply = GetReplyInBytes(sckSocket)

        ' Byte 1 is the reply code; 1 to 8 throw, while 0 and any other value pass.
        Select Case bytReply(1)
            Case 1
                Call ThrowSockExc(FTPErrors.SOCK_E5_GEN_FAIL)
            Case 2
                Call ThrowSockExc(FTPErrors.SOCK_E5_NOT_PERTD)
            Case 3
                Call ThrowSockExc(FTPErrors.SOCK_E5_NET_UNRCH)
            Case 4
                Call ThrowSockExc(FTPErrors.SOCK_E5_HOST_UNRCH)
            Case 5
                Call ThrowSockExc(FTPErrors.SOCK_E5_CONN_REF)
            Case 6
                Call ThrowSockExc(FTPErrors.SOCK_E5_TTL_EXP)
            Case 7
                Call ThrowSockExc(FTPErrors.SOCK_E5_CMD_NOSPRTD)
            Case 8
                Call ThrowSockExc(FTPErrors.SOCK_E5_ADDR_NOSPRTD)
        End Select
    End Sub

    '*****************************************************************
    'Function Name: ReadSock5AuthReplyAndValidate
    'Purpose: This function validates the authentication reply for Sock v5 
    'Calling: FTPConnect()
    'Input: 1. [in,out] Socket  to be written 
    'Return type: None
    '************************************************************************

    Private Sub ReadSock5AuthReplyAndValidate(ByRef sckSocket As System.Net.Sockets.Socket)
        Dim bytReply As Byte()

        bytReply = GetReplyInBytes(sckSocket)

        ' Byte 1 is the status of the name and password check; any nonzero value fails.
        If bytReply(1) <> 0 Then
            'If authentication fails
            Throw New FtpException(FTPErrors.SOCK_E5_AF, "Sock v5 authentication failed")
        End If
    End Sub

    Private Sub ClearTrappedReply()
        Try
            If Not sckControlSock Is Nothing Then
                ' Only data already waiting is read, one GetReply's worth, so a stale reply is not
                ' taken as the answer to the next command.
                If sckControlSock.Available > 0 Then
                    GetReply()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub InitializeBeforeStart()

        RetryLogin()
        'Clear all stale replies before any operation.
        ClearTrappedReply()
    End Sub

    Private Sub IterateToGetCurrentDir()
        Dim bPathFound As Boolean
        Do Until bPathFound
            ' The second space-separated token is taken with quotes removed, e.g. 257 "/pub" is
            ' current gives /pub, and further replies are read until that token starts with "/". A
            ' reply with no space throws IndexOutOfRangeException, and a server that never sends a
            ' path starting with "/" keeps this loop waiting.
            Dim tokens() As String = sGlobalControl.Split(CType(" ", Char))
            tokens(1) = tokens(1).Replace("""", "")
            If tokens(1).StartsWith("/") Then
                bPathFound = True
            Else
                sGlobalControl = GetReply()
                bPathFound = False
            End If
        Loop
    End Sub

    Private Function IdentifyListingType(ByVal sData As String) As FTPSystemType
        Dim lines As String()
        Dim counter As Integer
        Dim tokens As String()

        lines = sData.Split(CType(ControlChars.Lf, Char))
        If lines Is Nothing Then
            Diagnostics.Debug.WriteLine("No listing found. Therefore exiting")
            Return FTPSystemType.Unknown
        End If

        For counter = LBound(lines) To UBound(lines)
            ' The first line with at least four space-separated tokens is used, and runs of spaces
            ' count as empty tokens here.
            tokens = lines(counter).Trim.Split(CType(" ", Char))
            If tokens Is Nothing Then
                Diagnostics.Debug.WriteLine("Could not separate the listing. Therefore continuing search to next line.")
                Continue For
            Else
                If tokens.Length < 4 Then
                    Diagnostics.Debug.WriteLine("Less tokens found. Therefore continuing search to next line.")
                    Continue For
                Else
                    Exit For
                End If
            End If
        Next counter

        ' Reaching the end without a qualifying line means none was found. A listing ending in
        ' LF has an empty last element.
        If counter > UBound(lines) Then
            Diagnostics.Debug.WriteLine("Finished searching data. But could not identify the listing type. Hence exiting from the idetify function.")
            Return FTPSystemType.Unknown
        End If


        ' Only the first non-empty token decides. Length 8 with "-" at 2 and 5, such as 03-15-01,
        ' means Windows; one character means Netware; a ";" means VMS_Multinet; length 10, such as
        ' -rw-r--r--, means UNIX; anything else is Unknown.
        For counter = LBound(tokens) To UBound(tokens)
            If tokens(counter) <> "" Then
                If tokens(counter).Length = 8 And tokens(counter).IndexOf("-") = 2 And tokens(counter).LastIndexOf("-") = 5 Then
                    Return FTPSystemType.Windows
                ElseIf tokens(counter).Length = 1 Then
                    Return FTPSystemType.Netware
                ElseIf tokens(counter).IndexOf(";") > -1 Then
                    Return FTPSystemType.VMS_Multinet
                ElseIf tokens(counter).Length = 10 Then
                    Return FTPSystemType.UNIX
                Else
                    Return FTPSystemType.Unknown
                End If
            End If
        Next counter

    End Function
End Class

End Namespace
