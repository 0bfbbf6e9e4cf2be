' Builds a new FTP engine for a profile, applies the keep-alive settings from the general settings
' and the profile's own timeouts, then connects using the FTPConnect overload that matches the
' profile's proxy type. The engine is kept in the module-level objFTP and returned after the first
' attempt that does not throw. Failed logins are retried up to the configured login count.
Imports System.Threading
Imports System
Imports Microsoft.VisualBasic
Imports System.Net.Sockets
Imports AutoFTPManager.IxsaZo
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Namespace AutoFTPManager.AFMGetRemoteDirectory
Module modConnectForProfile
    ''' <summary>
    ''' Held at module level, so each call replaces the engine that the previous call left here.
    ''' </summary>
    Private WithEvents objFTP As New CSocksFTPEngine
    Public Function ConnectToFTPServer(ByVal objProfile As modProfile.udtProfileRec) As CSocksFTPEngine
        Dim i As Integer
        Dim sProfileDesc As String
        Dim objGenSettings As frmSettings.udtGeneralSettings
        Try
            ' Each call drops the field's previous engine and configures a fresh one, so no
            ' settings carry over from an earlier profile.
            objFTP = Nothing
            objFTP = New CSocksFTPEngine
            ' This description is passed only on the direct (no proxy) connection, and not to the
            ' proxy or dial-up overloads.
            sProfileDesc = GetProfileNameForDesc(objProfile.m_sProfileName)
            
            objGenSettings = RegGetGeneralSettings()
            objFTP.SetFTPKeepAliveSettings(objGenSettings.m_bEnableKeepAlive, objGenSettings.m_iKeepAliveIntervalSecs, objGenSettings.m_sKeepAliveCommand)
            objFTP.SetFTPTimeOut(objProfile.m_iOperTimeout, objProfile.m_iDataTimeout)
            objFTP.ChangeModificationTimeAfterUpload = objProfile.m_bChangeModificationTimeAfterUpload
            ' With iLoginRetries = 3, attempts run for i = 0, 1 and 2, and only an FtpException on
            ' i = 2 reaches the caller. If the count is zero or less, no attempt runs and the
            ' function returns Nothing.
            For i = 0 To g_FTPSetting.iLoginRetries - 1
                Try
                    ' The overloads are told apart by their arguments: SOCK4A repeats the SOCK4
                    ' call with a leading True, and dial-up passes False just before the final
                    ' True.
                    Select Case objProfile.m_iProxyType
                        Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
                            objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_iServerPort, sProfileDesc, objProfile.m_bActive, True)
                        Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4
                            objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, Nothing, True)
                        Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK4A
                            objFTP.FTPConnect(True, objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_iServerPort, objProfile.m_iProxyPort, Nothing, True)
                        Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_SOCK5
                            objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_sProxyName, objProfile.m_bUseAunthentication, objProfile.m_iServerPort, objProfile.m_iProxyPort, objProfile.m_sLoginName, objProfile.m_sLoginPassWord, Nothing, True)
                        Case modFTPDecl.FTPConnectionTypes.SOCKTYPE_DIALUP
                            objFTP.FTPConnect(objProfile.m_sHostName, objProfile.m_sUserName, objProfile.m_sPassWord, objProfile.m_bAutoDialUp, objProfile.m_sDialUpConnectionName, objProfile.m_iServerPort, Nothing, False, True)
                    End Select
                    ' Reached even when the proxy type matches no case, so the engine is then
                    ' returned without any connect call.
                    Return objFTP
                Catch exFTP As FtpException
                    ' Only FtpException is retried. Any other exception leaves the loop at once.
                    If i = g_FTPSetting.iLoginRetries - 1 Then
                        Throw exFTP
                    End If
                End Try
            Next
        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is rethrown, and other exceptions are not caught here, so everything
            ' except a retried FtpException reaches the caller.
            Throw ex
        End Try
    End Function

End Module
End Namespace
