Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports AutoFTPManager.RasDial
Namespace AutoFTPManager
Partial Public Class CSocksFTPEngine


#Region " Class variables "

    '/ Socket variables to listen/connect to control/data connection
    Private sckControlSock As Socket
    Private sckDataSock As Socket

    '/ Variables holding user provided connection details
    Private m_iSocksType As FTPConnectionTypes
    Private m_sHostName As String
    Private m_sUserName As String
    Private m_sPassWord As String
    Private m_iPort As Integer
    Private m_sProxyHost As String
    Private m_iProxyPort As Integer
    ''' <summary>
    ''' The value is in seconds and is multiplied by 1000 for the control socket receive timeout.
    ''' Being a Short, it cannot exceed 32767 seconds.
    ''' </summary>
    Private m_iOperatonTimeout As Short
    Private m_iTransferTimeout As Short
    Private m_sProfileName As String

    '/ Variables meant to decide if user wished for authentication before using SOCK5 proxy sever
    Private m_bUseSock5Auth As Boolean
    Private m_sSOCK5UserName As String
    Private m_sSOCK5UserPassWord As String
    '/ Variables running FTPServer
    Private m_bActive As Boolean
    '/ Variable autodialup and variable holding the dialup connection string
    Private m_bAutoDialup As Boolean
    Private m_sDialConnectionString As String

    Private m_sCurrentDirectory As String

    '/ Variable holding the server system
    Private m_iSystemType As FTPSystemType

    '/ Variable holding the resume support type
    Private m_bIsResumeSupported As Boolean

    '/ Variable holding Keepalive status
    Private m_bKeepAlive As Boolean
    Private m_sKeepAliveCommand As String
    Private m_iKeepAliveInterval As Integer
    '/ Handling modification time change after upload feature.
    '/ Variable holding support for setting modification time on remote directory
    '/ We need to know the time bias in GMT to convert the modification time of all remote files, as MDTM returns in GMT


    '/ variable denoting login success

    Private iTimeout As Integer
    Private iRetries As Integer
    Private Const UPLOAD_BLOCK_SIZE As Integer = 511
    Private Const CONTROL_BYTE_ARRAY_SIZE As Integer = 512
    Private sLastop As String
    Private sParDir As String
    Private iResponse As Short
    Private sGlobalControl As String
    Private iStartDownLoad As Short
    Private lTotByte As Long
    Private lGlobalFileSize As Long
    Private sGlobalFileName As String
    Private bIsFileOpened As Boolean
    Private iErrFlag As Long
    Private bIsSockClosed As Boolean
    Private bIsLastOpComplete As Boolean
    Private iTimer As Integer
    Private sFTPError As String
    Private sGlobalWaitFor As String
    Private sListing As String
    Private bSock5Complete As Boolean
    Private iKeepAliveSecs As Short
    Private bKeepAlive As Boolean
    Private bTimeOutOccurred As Boolean
    Private bTransTimeOutOccurred As Boolean
    Private dtPrevious As Date
    Private lBytesForSpeed As Long
    Private lSpeed As Double
    Private iPortLower As Integer
    Private iPortUpper As Integer
    Private gsRasConnectionMessage As String
    Private bAborted As Boolean
    Private bIsAbortCommand As Boolean
    Private oFile As File
    Private oFileStream As FileStream
    Private iTimediffPrev As Integer
    Private enterCount As Integer
    Private m_oFTPIPAddr As IPAddress
    Private m_oProxyAddr As IPAddress
    Private Const dtNoModificationDate As Date = #1/1/1857 1:01:00 AM#

    '/ variables for use with RAS connectopn
    Private WithEvents m_oRasDial As cRasDial

    '/ Timers for operation timeout and keep alive
    Private WithEvents tmrTimeout As System.Windows.Forms.Timer
    Private WithEvents tmrKeepAlive As System.Windows.Forms.Timer
#End Region

    '/ Events that are signalled
#Region " Events "
    Public Event eCtrlMsgArrival As eCtrlMsgArrivalEventHandler
    Public Event StatusMessage As StatusMessageEventHandler
    Public Event eBytesCopied As eBytesCopiedEventHandler
    Public Event eTimer As eTimerEventHandler
    Public Event eControlConnectionClosed As eControlConnectionClosedEventHandler
    Public Event eDataConnectionClosed As eDataConnectionClosedEventHandler
    Public Event eRasEvent As eRasEventEventHandler
    Public Event eCommandSent As eCommandSentEventHandler

#End Region

#Region " Class property procedures "
#Region " Read only Properties "
    Public ReadOnly Property FTPServerHostName() As String
        Get
            Return m_sHostName
        End Get
    End Property
    Public ReadOnly Property FTPUserName() As String
        Get
            Return m_sUserName
        End Get
    End Property
    Public ReadOnly Property FTPPassword() As String
        Get
            Return m_sPassWord
        End Get
    End Property
    Public ReadOnly Property ConnectionType() As FTPConnectionTypes
        Get
            Return m_iSocksType
        End Get
    End Property
    Public ReadOnly Property ProxyHostName() As String
        Get
            Return m_sProxyHost
        End Get
    End Property
    Public ReadOnly Property FTPServerPort() As Integer
        Get
            Return m_iPort
        End Get
    End Property
    ''' <summary>
    ''' The port is held as an Integer and returned as its string form, so 1080 comes back as
    ''' "1080".
    ''' </summary>
    Public ReadOnly Property ProxyPort() As String
        Get
            Return CStr(m_iProxyPort)
        End Get
    End Property
    Public ReadOnly Property bRequireAuthentication() As Boolean
        Get
            Return m_bUseSock5Auth
        End Get
    End Property
    Public ReadOnly Property SOCK5UserName() As String
        Get
            Return m_sSOCK5UserName
        End Get
    End Property
    Public ReadOnly Property SOCK5PassWord() As String
        Get
            Return m_sSOCK5UserPassWord
        End Get
    End Property
    Public ReadOnly Property bIsAutoDial() As Boolean
        Get
            Return m_bAutoDialup
        End Get
    End Property
    Public ReadOnly Property DialUpConnectionName() As String
        Get
            Return m_sDialConnectionString
        End Get
    End Property
    Public ReadOnly Property OperationTimeOutSecs() As Integer
        Get
            Return m_iOperatonTimeout
        End Get
    End Property
    Public ReadOnly Property TransferTimeOutSecs() As Integer
        Get
            Return m_iTransferTimeout
        End Get
    End Property
    Public ReadOnly Property ProfileName() As String
        Get
            Return m_sProfileName
        End Get
    End Property

#End Region
#Region " Read Write Properties "
    Public ReadOnly Property ResumeSupported() As Boolean
        Get
            Return m_bIsResumeSupported
        End Get
    End Property
    Public Property ChangeModificationTimeAfterUpload() As Boolean
        Get
            Return m_bChangeModificationTimeAfterUpload
        End Get
        Set(ByVal Value As Boolean)
            m_bChangeModificationTimeAfterUpload = Value
        End Set
    End Property
#End Region
#End Region


#Region " Public class methods "

#Region " FTP connect Methods "
    '=================================================================================
    '                               FTPConnectWitoutSock
    '=================================================================================
    '     This function will open a control socket to the FTP server running on
    'the remote server, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables : sHostNm,    string     contains the host name of the remote server (Mandatory)
    '                             sUserNm,    string     contains the user name for the ftp account (Mandatory)
    '                             sPassWd,    string     contains the password for the FTP account (Mandatory)
    '                                                       If not mentioned anonymous password is used
    '                             iFTPPort,   int        contains the port on which ftp server is listening
    '                                                       If not specified the default port 21 is used
    '
    '     Output                          :   boolean    returns if connection is successful or not
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, Optional ByVal iFTPPort As Int32 = 21, Optional ByVal sProfileName As String = Nothing, Optional ByVal bActive As Boolean = False, _
    Optional ByVal bIsFileManager As Boolean = False) As Boolean
        Dim iCount As Integer
        Dim iMaxRetries As Integer

        ' The file manager gets a single attempt, and other callers get the configured number of
        ' login retries. Only an FtpException leads to another attempt; any other exception leaves
        ' at once. A retry count of zero or less still gets one attempt.
        If bIsFileManager = True Then
            iMaxRetries = 1
        Else
            iMaxRetries = Math.Max(g_FTPSetting.iLoginRetries, 1)
        End If

        For iCount = 1 To iMaxRetries
            Try
                Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", iFTPPort, sProfileName, , False, Nothing, Nothing, , , bActive)
            Catch oEx As FtpException
                ' Only the failure of the last attempt is rethrown. Earlier failures are dropped.
                If iCount = iMaxRetries Then
                    Throw oEx
                End If
            End Try
        Next
    End Function

    '=================================================================================
    '                               FTPConnect
    '=================================================================================
    '     This function will open a control socket to the FTP server running on
    'the remote server, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables : sHostNm,    string     contains the host name of the remote server (Mandatory)
    '                             sUserNm,    string     contains the user name for the ftp account (Mandatory)
    '                             sPassWd,    string     contains the password for the FTP account (Mandatory)
    '                                                       If not mentioned anonymous password is used
    '                             sProxyName, string     Proxy Name
    '                             ProxyType   enum       Connection type
    '                             iFTPPort,   int        contains the port on which ftp server is listening
    '                                                       If not specified the default port 21 is used
    '                             iProxyPort, int        contains the port on which proxy is listening
    '
    '     Output                          :   boolean    returns if connection is successful or not
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal sProxyName As String, ByVal ProxyType As FTPConnectionTypes, Optional ByVal iFTPPort As Int32 = 21, Optional ByVal iProxyPort As Int32 = 1080, Optional ByVal sProfileName As String = Nothing) As Boolean
        Dim iCount As Integer
        ' This overload always uses the configured retry count and never SOCKS5 authentication,
        ' whatever the type. A count of zero or less still gets one attempt.
        For iCount = 1 To Math.Max(g_FTPSetting.iLoginRetries, 1)
            Try
                Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, ProxyType, sProxyName, iFTPPort, sProfileName, iProxyPort, False, Nothing, Nothing, , , False)
            Catch oEx As FtpException
                If iCount >= g_FTPSetting.iLoginRetries Then
                    Throw oEx
                End If
            End Try
        Next
    End Function

    '=================================================================================
    '                               FTPConnect - SOCKS 4 Function
    '=================================================================================
    '     This function will open a control socket to the SOCKS 4 proxy server running on
    'a remote machine and which will in turn connect to the remote FTP server and set the 
    'communication channel, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables     : sHostNm,        string     contains the host name of the remote server (Mandatory)
    '                                 sUserNm,        string     contains the user name for the ftp account (Mandatory)
    '                                 sPassWd,        string     contains the password for the FTP account (Mandatory)
    '                                                             If not mentioned anonymous password is used
    '                                 sSOCK4ProxyName string     Proxy Name for SOCKS4 protocol d using, If you passed. then it will try 
    '                                                             resolving it at local DNS else you have specified the DNS
    '                                 iFTPPort,       int        contains the port on which ftp server is listening
    '                                                             If not specified the default port 21 is used
    '                                 iProxyPort,     int        contains the port on which proxy is listening, If not specified default port 1080 is used
    '
    '     Output                          :   boolean    returns if connection is successful or not
    ' 
    '
    '     Assumption      : No support for SOCKS4A is provided. The reason being most of the servers 
    '                       out there as of now do support SOCKS4
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal sSOCK4ProxyName As String, Optional ByVal iFTPPort As Integer = 21, Optional ByVal iProxyPort As Integer = 1080, Optional ByVal sProfileName As String = Nothing, _
    Optional ByVal bIsFileManager As Boolean = False) As Boolean
        Dim iCount As Integer
        Dim iMaxRetries As Integer

        If bIsFileManager = True Then
            iMaxRetries = 1
        Else
            iMaxRetries = Math.Max(g_FTPSetting.iLoginRetries, 1)
        End If

        For iCount = 1 To iMaxRetries
            Try
                Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_SOCK4, sSOCK4ProxyName, iFTPPort, sProfileName, iProxyPort, False, Nothing, Nothing, , , False)
            Catch oEx As FtpException
                If iCount = iMaxRetries Then
                    Throw oEx
                End If
            End Try
        Next
    End Function


    '=================================================================================
    '                               FTPConnect - SOCKS 4A Function - Overloaded
    '=================================================================================
    '     This function will open a control socket to the SOCKS 4A proxy server running on
    'a remote machine and which will in turn connect to the remote FTP server and set the 
    'communication channel, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables     : bIsSock4A,      boolean flag denoting SOCKS 4 or SOCKS 4A
    '                                 sHostNm,        string     contains the host name of the remote server (Mandatory)
    '                                 sUserNm,        string     contains the user name for the ftp account (Mandatory)
    '                                 sPassWd,        string     contains the password for the FTP account (Mandatory)
    '                                                             If not mentioned anonymous password is used
    '                                 sSOCK4AProxyName string     Proxy Name for SOCKS4A protocol if you going to use, If you pass it will try 
    '                                                             resolving it at local DNS else you have specified the DNS
    '                                 iFTPPort,       int        contains the port on which ftp server is listening
    '                                                             If not specified the default port 21 is used
    '                                 iProxyPort,     int        contains the port on which proxy is listening, If not specified default port 1080 is used
    '
    '     Output                          :   boolean    returns if connection is successful or not
    '=================================================================================
    Public Function FTPConnect(ByVal bIsSock4A As Boolean, ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal sSOCK4AProxyName As String, Optional ByVal iFTPPort As Integer = 21, Optional ByVal iProxyPort As Integer = 1080, Optional ByVal sProfileName As String = Nothing, _
    Optional ByVal bIsFileManager As Boolean = False) As Boolean
        Dim iCount As Integer
        Dim iMaxRetries As Integer

        If bIsFileManager = True Then
            iMaxRetries = 1
        Else
            iMaxRetries = Math.Max(g_FTPSetting.iLoginRetries, 1)
        End If

        For iCount = 1 To iMaxRetries
            Try
                ' bIsSock4A chooses between SOCKS 4A and SOCKS 4 on every attempt.
                If bIsSock4A Then
                    Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_SOCK4A, sSOCK4AProxyName, iFTPPort, sProfileName, iProxyPort, False, Nothing, Nothing, , , False)
                Else
                    Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_SOCK4, sSOCK4AProxyName, iFTPPort, sProfileName, iProxyPort, False, Nothing, Nothing, , , False)
                End If
            Catch oEx As FtpException
                If iCount = iMaxRetries Then
                    Throw oEx
                End If
            End Try
        Next
    End Function


    '=================================================================================
    '                               FTPConnect - SOCKS 5 Function - Overloaded
    '=================================================================================
    '     This function will open a control socket to the SOCKS 5 proxy server running on
    'a remote machine and which will in turn connect to the remote FTP server and set the 
    'communication channel, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables     : sHostNm,          string     contains the host name of the remote server (Mandatory)
    '                                 sUserNm,          string     contains the user name for the ftp account (Mandatory)
    '                                 sPassWd,          string     contains the password for the FTP account (Mandatory)
    '                                                               If not mentioned anonymous password is used
    '                                 sSOCK5ProxyName   string     Proxy Name for SOCKS 5 protocol, If you pass it will try 
    '                                                               resolving it at local DNS else you have specified the DNS
    '                                 bUseSock5Auth     boolean    Do you want the SOCK 5 server to authenticate you, if yes then pass
    '                                                               TRUE else False
    '                                 iFTPPort,         int        contains the port on which ftp server is listening
    '                                                               If not specified the default port 21 is used
    '                                 iProxyPort,       int        contains the port on which proxy is listening, If not specified default port 1080 is used
    '                                 sSOCK5UserName    string     user-name to authenticated by the SOCK5 server
    '                                 sSOCK5Passwd      string     password to authenticated by the SOCK5 server
    '
    '     Output                          :   boolean    returns if connection is successful or not
    ' 
    '
    '     Assumptions     : Most of the servers (found on net) do not require authentication, in fact
    '                       they just do not check. So in this method i will authenticate the user 
    '                       any way. Also the user name generally passed to the SOCK5 server is the same
    '                       user name you wil pass to the remote FTP server
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal sSOCK5ProxyName As String, ByVal bUseSock5Auth As Boolean, Optional ByVal iFTPPort As Integer = 21, Optional ByVal iProxyPort As Integer = 1080, Optional ByVal sSOCK5UserName As String = Nothing, Optional ByVal sSOCK5Passwd As String = Nothing, Optional ByVal sProfileName As String = Nothing, _
    Optional ByVal bIsFileManager As Boolean = False) As Boolean
        Dim iCount As Integer
        Dim iMaxRetries As Integer

        If bIsFileManager = True Then
            iMaxRetries = 1
        Else
            iMaxRetries = Math.Max(g_FTPSetting.iLoginRetries, 1)
        End If
        For iCount = 1 To iMaxRetries
            Try
                ' Without authentication the SOCKS5 user name and password are not passed on.
                If Not bUseSock5Auth Then
                    Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_SOCK5, sSOCK5ProxyName, iFTPPort, sProfileName, iProxyPort, False, Nothing, Nothing, , , False)
                Else
                    Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_SOCK5, sSOCK5ProxyName, iFTPPort, sProfileName, iProxyPort, True, sSOCK5UserName, sSOCK5Passwd, , , False)
                End If
            Catch oEx As FtpException
                If iCount = iMaxRetries Then
                    Throw oEx
                End If
            End Try
        Next

    End Function


    '=================================================================================
    '                               FTPConnect - No Socket Function Overlaoded
    '=================================================================================
    '     This function will open a control socket to the FTP server running on
    '     the remote server, will do a CRLF translation before sending each of the command
    '
    '     Input       Variables : sHostNm,              string     contains the host name of the remote server (Mandatory)
    '                             sUserNm,              string     contains the user name for the ftp account (Mandatory)
    '                             sPassWd,              string     contains the password for the FTP account (Mandatory)
    '                                                               If not mentioned anonymous password is used
    '                             bAutoDialUp,          Boolean    If the dial up needs to be automatic
    '                             sDialUpConnectionName String     Name of a dial up connection if autodial needs to be activated
    '                             iFTPPort,             int        contains the port on which ftp server is listening
    '                                                               If not specified the default port 21 is used
    '
    '     Output                          :   boolean    returns if connection is successful or not
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal bAutoDialUp As Boolean, ByVal sDialUpConnectionName As String, Optional ByVal iFTPPort As Integer = 21, Optional ByVal sProfileName As String = Nothing, Optional ByVal bActive As Boolean = False, _
    Optional ByVal bIsFileManager As Boolean = False) As Boolean
        Dim iCount As Integer
        Dim iMaxRetries As Integer

        If bIsFileManager = True Then
            iMaxRetries = 1
        Else
            iMaxRetries = Math.Max(g_FTPSetting.iLoginRetries, 1)
        End If

        For iCount = 1 To iMaxRetries
            Try
                Return Me.FTPConnect(sHostNm, sUserNm, sPassWd, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", iFTPPort, sProfileName, , False, Nothing, Nothing, bAutoDialUp, sDialUpConnectionName, bActive)
            Catch oEx As FtpException
                If iCount = iMaxRetries Then
                    Throw oEx
                End If
            End Try
        Next
    End Function

    '=================================================================================
    '                               FTPConnect - Overloaded (Consolidated)
    '=================================================================================
    '    This function allows you to connect to the remote server. It has the ability
    '    of connecting via all the protocols of the Socks Servers. So you much specify the
    '    connection type before hand. This function is the one stop solution for all your
    '    need to connect to the remote ftp server
    '=================================================================================
    Public Function FTPConnect(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal iConnectionType As FTPConnectionTypes, Optional ByVal sProxyName As String = "", Optional ByVal iFTPPort As Integer = 21, Optional ByVal sProfileName As String = "", Optional ByVal iProxyPort As Integer = 1080, Optional ByVal bUseSOCK5Auth As Boolean = False, Optional ByVal sSOCK5UserName As String = Nothing, Optional ByVal sSOCK5UserPassWord As String = Nothing, Optional ByVal bAutoDialUp As Boolean = False, Optional ByVal sDialUpConnString As String = Nothing, Optional ByVal bActive As Boolean = False) As Boolean
        Dim sReply As String


        Try
            sLastop = "Login"
            ' A new timer is created on every call and ticks once a second while the login runs.
            ' It is disabled again after a successful login.
            tmrTimeout = New Timer
            tmrTimeout.Interval = 1000

            '/ Stop the keep alive timer
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            'Set Global variables with the details
            m_sDialConnectionString = sDialUpConnString
            m_bAutoDialup = bAutoDialUp

            ' If the dialing has to be done
            If m_sDialConnectionString <> Nothing Then
                If m_sDialConnectionString = Nothing Then
                    FTPConnect = False
                    Exit Function
                Else
                    ' A failed dial returns False without throwing. The retry loops in the other
                    ' overloads then return that False at once and do not try again.
                    If Not RasDial(m_sDialConnectionString, m_bAutoDialup) Then
                        FTPConnect = False
                        Exit Function
                    End If
                End If
            End If

            'Create socket
            sckControlSock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' The setting is in seconds and ReceiveTimeout takes milliseconds, so 30 gives 30000.
            ' Zero leaves receives without a timeout. This method does not set the field, so the
            ' value is whatever it held before the call.
            sckControlSock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, m_iOperatonTimeout * 1000)

            'A proxy connection needs a proxy name
            If iConnectionType <> FTPConnectionTypes.SOCKTYPE_NOSOCK And iConnectionType <> FTPConnectionTypes.SOCKTYPE_DIALUP Then
                ' The ArgumentException is not an FtpException, so no retry follows it.
                If sProxyName = "" Then
                    Throw New ArgumentException("Proxy name not specified")
                End If
            End If
            'Initialize variables with user provided settings
            m_iSocksType = iConnectionType
            ' Settings are stored before any network step, so the read-only properties describe
            ' the last attempt even when it fails.
            m_sHostName = sHostNm
            m_sUserName = sUserNm
            m_sPassWord = sPassWd
            m_iPort = iFTPPort
            m_iProxyPort = iProxyPort
            m_sProfileName = sProfileName
            m_bActive = bActive
            ' The proxy name is resolved and stored only when one is given. On a direct connection
            ' the proxy address and host keep the values of any earlier call.
            If sProxyName <> "" Then
                RaiseEvent StatusMessage("Resolving host name " & sProxyName)
                'Set the DNS for the proxy server
                m_oProxyAddr = Dns.Resolve(sProxyName).AddressList(0)
                'Store the proxy hostname
                m_sProxyHost = sProxyName
            End If
            RaiseEvent StatusMessage("Resolving host name " & m_sHostName)
            'Set the DNS for the FTP server
            Try
                m_oFTPIPAddr = Dns.Resolve(m_sHostName).AddressList(0)
            Catch exResolve As SocketException
                If m_iSocksType <> FTPConnectionTypes.SOCKTYPE_SOCK4A And m_iSocksType <> FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                    Throw
                End If
                m_oFTPIPAddr = Nothing
            End Try

            'Timeout time initialization
            tmrTimeout.Enabled = True

            'Connect to the proxy server
            If m_iSocksType <> FTPConnectionTypes.SOCKTYPE_NOSOCK And m_iSocksType <> FTPConnectionTypes.SOCKTYPE_DIALUP Then
                Dim oRemEndPoint As EndPoint
                'Build the proxy end point
                oRemEndPoint = New IPEndPoint(m_oProxyAddr, m_iProxyPort)
                RaiseEvent StatusMessage("Connecting to " & m_sProxyHost)
                sckControlSock.Connect(oRemEndPoint)
                RaiseEvent StatusMessage("Connected to " & m_sProxyHost)

                'If FTP connection to be made thru SOCK 5
                If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                    If bUseSOCK5Auth = True Then
                        m_bUseSock5Auth = True
                        m_sSOCK5UserName = sSOCK5UserName
                        m_sSOCK5UserPassWord = sSOCK5UserPassWord
                    Else
                        m_bUseSock5Auth = False
                    End If

                    'First connection to the SOCK5 server
                    'Fill in the Socket V5 connect details
                    bytSv5controls(0) = 5
                    bytSv5controls(1) = 1
                    If m_bUseSock5Auth = False Then
                        bytSv5controls(2) = 0
                    Else
                        bytSv5controls(2) = 2
                    End If

                    'Trim the array to the three bytes of the greeting
                    ReDim Preserve bytSv5controls(2)
                    sckControlSock.Send(bytSv5controls)

                    'Get function to mark whether we got a valid replt or not
                    ReadSock5FirstReplyAndValidate(sckControlSock)

                    'After this is successful read the reply and check whether it is a valid one or not
                    If m_bUseSock5Auth = True Then
                        'Use a separate function to get teh username/password byte array format
                        sckControlSock.Send(GetSock5AuthBytArr(m_sSOCK5UserName, m_sSOCK5UserPassWord))
                        'Take the reply and validate it
                        ReadSock5AuthReplyAndValidate(sckControlSock)
                    End If

                    'Start work on mentioning the remote host details to the SOCK 5 server
                    'Before start see where we have to connect. Send the name or the DNS to the socks server
                    CreatePacket(m_sHostName)

                    'Send the code to the server
                    sckControlSock.Send(bytSv5controls)

                    'Get function to mark whether we got a valid replt or not
                    ReadSock5SecondReplyAndValidate(sckControlSock)

                End If

                'If SOCKS 4/ SOCKS 4 A connection is to be established
                If m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4 Or m_iSocksType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                    'So since our initial SOCKS header is all set, just create the packet and send it
                    CreatePacket(m_sHostName)
                    'Send our request to the proxy server
                    sckControlSock.Send(bytSv4controls)
                    'Now our request has been sent read the reply and check if you can press on
                    Sock4ReplyAndValidate(sckControlSock)
                End If

            End If

            'Connect to the FTP server
            If m_iSocksType = FTPConnectionTypes.SOCKTYPE_NOSOCK Or m_iSocksType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                Dim oRemEndPoint As EndPoint = New IPEndPoint(Dns.Resolve(m_sHostName).AddressList(0), m_iPort)
                RaiseEvent StatusMessage("Connecting to " & m_sHostName)
                sckControlSock.Connect(oRemEndPoint)
                RaiseEvent StatusMessage("Connected to " & m_sHostName)
            End If

            'Get the reply from the connected server
            sReply = GetReply()
            If IsFTPError(sReply) Then
                bIsLastOpComplete = True
                ' The error code is the numeric reply minus 2147220992. For example, "530 Not
                ' logged in." gives Val 530 and the code 530 - 2147220992 = -2147220462. Val reads
                ' only the leading digits, so the text after the code does not change the result.
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), sReply)
            End If

            'Issue a user command
            sReply = SendCommand("USER " & m_sUserName, True)
            If IsFTPError(sReply) Then
                bIsLastOpComplete = True
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), sReply)
            End If

            'Issue pass command
            sReply = SendCommand("PASS " & m_sPassWord, True)
            If IsFTPError(sReply) Then
                bIsLastOpComplete = True
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), sReply)
            End If

            ' ASCII is set as the session's default transfer type. A failure here fails the whole
            ' connect, even though the login has already succeeded.
            sReply = SendCommand("TYPE A", True)
            If IsFTPError(sReply) Then
                bIsLastOpComplete = True
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), sReply)
            End If

            m_sCurrentDirectory = GetRemoteCurrentDir()
            ' Replace makes a single pass. "//home//user" becomes "/home/user", but "///a" becomes
            ' "//a".
            m_sCurrentDirectory = m_sCurrentDirectory.Replace("//", "/")
            ' The system type decides whether SetFilePermissions sends anything, because it only
            ' acts on UNIX servers.
            m_iSystemType = GetSystemType()
            Help()
            'Reset the objects
            tmrTimeout.Enabled = False

            'Start the keep alive timer
            tmrKeepAlive.Enabled = True
            iTimer = 0
            ' This flag is set only after every step above has succeeded. The catch block clears
            ' it on any failure.
            m_bLoggedIn = True

            FTPConnect = True


        Catch ex As Exception
            m_bLoggedIn = False
            'Discard all the transfer related variables
            ResetVariables()
            'Raise an error to user
            If ex.GetType.Equals(GetType(FtpException)) Then
                If Not sckControlSock Is Nothing Then sckControlSock.Close()
                'Also throw
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), ex.Message)
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                'And throw
                sckControlSock.Close()
                ' Socket failures come out here as an FtpException, so the retry loops in the
                ' other overloads try again. These include a host name that cannot be resolved and
                ' a refused connection. The control socket is closed first, and each attempt
                ' creates a new one.
                Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, ex.Message)
            ElseIf ex.Message = "A connection attempt failed because the connected party did not properly respond after a period of time, or established connection failed because connected host has failed to respond" Then
                sckControlSock.Close()
                'And throw
                Throw New FtpException(FTPErrors.E_CONTROL_CONNECTION_CLOSED, ex.Message)
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'This will allow us to abort the connect thread
                FTPConnect = False
            Else
                ' Any other exception is rethrown as a plain Exception that carries only the
                ' message. This includes the ArgumentException for a missing proxy name. The retry
                ' loops do not catch it, so it ends the retries at once.
                Throw New Exception(ex.Message)
            End If
        End Try
    End Function

#End Region

#Region " SITE Functions "
    '================================================================================
    '                               SetFilePermissions
    '=================================================================================
    '     This function sets file permissions for the specified file
    '
    '     Input      Variables : sRemoteFileName  string ,    the name of remote file, which will be uploaded
    '                            iPermissions      int ,       contains permissions to be set on the remote file
    '================================================================================
    Public Sub SetFilePermissions(ByVal sRemoteFileName As String, ByVal iPermissions As Integer)
        Dim sReply As String
        Try
            InitializeBeforeStart()
            'Also check the creation mode
            If m_iSystemType = FTPSystemType.UNIX And iPermissions > 0 Then
                ' The operation is marked incomplete while the command runs, and marked complete
                ' again on both the success path and the error path.
                bIsLastOpComplete = False
                'Stop keepalive to KeepAliveTimer
                tmrKeepAlive.Stop()
                iKeepAliveSecs = 0
                ' Str adds a leading space for non-negative numbers, and Trim removes it, so 644
                ' gives "SITE CHMOD 644 name". The integer is written in decimal, so callers pass
                ' the digits as they should appear, such as 644, not the octal value 420.
                sReply = SendCommand("SITE CHMOD " & Trim(Str(iPermissions)) & " " & sRemoteFileName, True)
                If IsFTPError(sReply) Then
                    bIsLastOpComplete = True
                    ' The error code is always E_PERMISSION_CHANGE_DENIED, whatever the reply
                    ' says. The message comes from sFTPError, not from the reply text.
                    Throw New FtpException(FTPErrors.E_PERMISSION_CHANGE_DENIED, sFTPError)
                End If
                bIsLastOpComplete = True
            End If
        Catch ex As Exception
            'Discard all the transfer related variables
            ResetVariables()
            'And throw
            If ex.GetType.Equals(GetType(FtpException)) Then
                Throw ex
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                ' Here a socket failure becomes E_UNKNOWN_ERROR, whereas FTPConnect turns it into
                ' E_CONTROL_CONNECTION_CLOSED.
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'This will allow us to abort the connect thread
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region " FTPClose "
    '=================================================================================
    '                               FTPClose
    '=================================================================================
    '     This function will close the control socket to the FTP server running on
    '     the remote server and terminate the connection.
    '     
    '     Input      Variables : None
    '================================================================================

    Public Sub FTPClose()
        Dim sReply As String
        Try
            InitializeBeforeStart()

            sLastop = "Quit"
            'Stop keepalive to KeepAliveTimer
            tmrKeepAlive.Stop()
            iKeepAliveSecs = 0
            'Send quit command
            sReply = SendCommand("QUIT", True)
            If IsFTPError(sReply) Then
                bIsLastOpComplete = True
                ' This uses an offset of 2147220991, so a "421" reply gives 421 - 2147220991 =
                ' -2147220570. The exception is caught below and rebuilt with the 2147220992
                ' offset, so the caller receives the code computed there.
                sckControlSock.Close()
                Throw New FtpException(CType(Val(sReply) - 2147220991.0#, FTPErrors), sGlobalControl)
            End If

            'If data still pending, then clean up
            sckDataSock.Close()

            'Close the control socket
            sckControlSock.Close()
        Catch ex As Exception
            'Discard all the transfer related variables
            ResetVariables()
            'Raise an error to user
            If ex.GetType.Equals(GetType(FtpException)) Then
                'Also throw
                Throw New FtpException(CType(Val(sReply) - 2147220992.0#, FTPErrors), ex.Message)
            ElseIf ex.GetType.Equals(GetType(SocketException)) Then
                'And throw
                Throw New FtpException(FTPErrors.E_UNKNOWN_ERROR, ex.Message)
            ElseIf ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
                'This will allow us to abort the connect thread
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Sub

#End Region

#End Region


End Class
End Namespace
