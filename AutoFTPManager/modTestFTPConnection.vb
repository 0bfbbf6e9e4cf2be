' Checks whether an FTP login works with the proxy settings stored for the application.
' TestConnection reads those settings, picks the connection type and the arguments it needs, and
' hands them to ConnectToserverForTestConnection. That routine calls the matching FTPConnect
' overload on the shared objTestFTP, after which TestConnection probes the data connection and
' disconnects. FtpException goes back to the caller, while any other error opens the error-report
' dialog and the function returns False.
Option Strict Off
Option Explicit On

Imports AutoFTPManager.AFMProfileFunctions.modProfile

Namespace AutoFTPManager
Module modTestFTPConnection

    '*************************************************************************
    'Description    : Creates a temporary object of SockFTPEngine for 
    '                 connecting to the FTP Server and checking the FTP-connection
    'Parameters     : host ,username ,password, port number eg 21
    'Return         : Boolean value, true for successful connection else false.
    '*************************************************************************

    Private WithEvents objTestFTP As CSocksFTPEngine

    Public Function TestConnection(ByVal shostname As String, ByVal susername As String, ByVal spassword As String, ByVal sportnumber As String, Optional ByVal bmode As Boolean = False) As Boolean
        Dim objConnDetails As udtConnectionDetails
        Dim bResult As Boolean
        Try
            objConnDetails = New udtConnectionDetails
            If objTestFTP Is Nothing Then
                objTestFTP = New CSocksFTPEngine
            End If

            ' Replaces the empty structure made above with the stored proxy type, proxy host and
            ' port, SOCKS5 login and dial-up settings.
            objConnDetails = GetRegConnDetails()

            ' The port string goes through Val, so non-numeric text becomes 0. Without a proxy the
            ' proxy name is empty and 1080 is only passed to fill the slot. SOCKS4 and 4A add the
            ' proxy host and port, SOCKS5 also adds its login, and dial-up also passes the
            ' auto-dial flag, connection name and bmode as the active flag. A proxy type outside
            ' these five leaves bResult False.
            If objConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_NOSOCK Then
                bResult = ConnectToserverForTestConnection(shostname.Trim, susername, spassword, FTPConnectionTypes.SOCKTYPE_NOSOCK, "", Val(sportnumber), 1080, False, Nothing, Nothing, False, False, Nothing)
            ElseIf objConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4 Then
                bResult = ConnectToserverForTestConnection(shostname.Trim, susername, spassword, FTPConnectionTypes.SOCKTYPE_SOCK4, objConnDetails.m_sProxyName, Val(sportnumber), objConnDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)
            ElseIf objConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK4A Then
                bResult = ConnectToserverForTestConnection(shostname.Trim, susername, spassword, FTPConnectionTypes.SOCKTYPE_SOCK4A, objConnDetails.m_sProxyName, Val(sportnumber), objConnDetails.m_iProxyPort, False, Nothing, Nothing, False, False, Nothing)
            ElseIf objConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_SOCK5 Then
                bResult = ConnectToserverForTestConnection(shostname.Trim, susername, spassword, FTPConnectionTypes.SOCKTYPE_SOCK5, objConnDetails.m_sProxyName, Val(sportnumber), objConnDetails.m_iProxyPort, objConnDetails.m_bUseAunthentication, objConnDetails.m_sLoginName, objConnDetails.m_sLoginPassWord, False, False, Nothing)
            ElseIf objConnDetails.m_iProxyType = FTPConnectionTypes.SOCKTYPE_DIALUP Then
                bResult = ConnectToserverForTestConnection(shostname.Trim, susername, spassword, FTPConnectionTypes.SOCKTYPE_DIALUP, objConnDetails.m_sProxyName, Val(sportnumber), objConnDetails.m_iProxyPort, objConnDetails.m_bUseAunthentication, objConnDetails.m_sLoginName, objConnDetails.m_sLoginPassWord, bmode, objConnDetails.m_bAutoDialUp, objConnDetails.m_sDialUpConnectionName)
            End If

            ' Runs even when the login failed, passing bmode; its outcome does not change the
            ' value returned.
            objTestFTP.CheckForDataConnection(bmode)
            If objTestFTP.IsConnected() Then
                objTestFTP.FTPDisconnect()
            End If

            'Return True/False
            objTestFTP = Nothing
            objConnDetails = Nothing
            TestConnection = bResult
        Catch ftpExcep As FtpException
            Throw ftpExcep


        Catch exp_TestConn As Exception

            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modTestFTPConnection"
                .SubroutineNameForBug = "TestConnection"
                .ErrDescriptionForBug = exp_TestConn.Message()
                .Errn = -1
                .ErrStacktrace = exp_TestConn.StackTrace()
                .Errp = exp_TestConn.Source()
            End With
            errfrm.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Each case uses only some of the optional parameters, so the defaults matter only there. The
    ''' SOCKS4A call differs from SOCKS4 by its leading True argument, which picks a different
    ''' overload. A type outside the five cases returns False.
    ''' </summary>
    Private Function ConnectToserverForTestConnection(ByVal sHostNm As String, ByVal sUserNm As String, ByVal sPassWd As String, ByVal iSocksTypeParam As FTPConnectionTypes, _
                                            Optional ByVal sProxyName As String = "", Optional ByVal iFTPServerPortParam As Integer = 21, Optional ByVal iProxyPortParam As Integer = 1080, Optional ByVal bUseSock5AuthParam As Boolean = False, Optional ByVal sSock5UNm As String = Nothing, Optional ByVal sSock5Pass As String = Nothing, Optional ByVal bActive As Boolean = False, Optional ByVal bAutoDialupParam As Boolean = False, Optional ByVal sDialUpConnectionNameParam As String = Nothing) As Boolean

        Try
            Dim Result As Boolean
            Select Case iSocksTypeParam
                Case FTPConnectionTypes.SOCKTYPE_NOSOCK
                    Result = objTestFTP.FTPConnect(sHostNm, sUserNm, sPassWd, iFTPServerPortParam, Nothing, bActive, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4
                    Result = objTestFTP.FTPConnect(sHostNm, sUserNm, sPassWd, sProxyName, iFTPServerPortParam, iProxyPortParam, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK4A
                    Result = objTestFTP.FTPConnect(True, sHostNm, sUserNm, sPassWd, sProxyName, iFTPServerPortParam, iProxyPortParam, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_SOCK5
                    Result = objTestFTP.FTPConnect(sHostNm, sUserNm, sPassWd, sProxyName, bUseSock5AuthParam, iFTPServerPortParam, iProxyPortParam, sSock5UNm, sSock5Pass, Nothing, False)
                Case FTPConnectionTypes.SOCKTYPE_DIALUP
                    Result = objTestFTP.FTPConnect(sHostNm, sUserNm, sPassWd, bAutoDialupParam, sDialUpConnectionNameParam, iFTPServerPortParam, Nothing, bActive, False)
            End Select
            ConnectToserverForTestConnection = Result
            Return Result
        Catch ftpEx As FtpException
            Throw ftpEx
        Catch ex1 As Exception
            Dim errfrm As New frmSendError()
            With errfrm
                .FormNameForBug = "modTestFTPConnection"
                .SubroutineNameForBug = "TestConnection"
                .ErrDescriptionForBug = ex1.Message()
                .Errn = -1
                .ErrStacktrace = ex1.StackTrace()
                .Errp = ex1.Source()
            End With
            errfrm.ShowDialog()
        End Try

    End Function

End Module
End Namespace
