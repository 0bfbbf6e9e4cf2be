' Declares two exception types for FTP failures. FtpException keeps the numeric FTPErrors code in
' m_nNumber next to the message, while FTPPASVException accepts a code but keeps only the message.
Imports System
Imports Microsoft.VisualBasic
Imports System.Net.Sockets
Imports AutoFTPManager.IxsaZo

Namespace AutoFTPManager
Public Class FtpException
    Inherits Exception
    Public m_nNumber As Long
    Public Sub New(ByVal nErrorNumber As modFTPDecl.FTPErrors, ByVal sMessage As String)
        MyBase.New(sMessage)
        m_nNumber = nErrorNumber
    End Sub
End Class
Public Class FTPPASVException
    Inherits Exception
    Public Sub New(ByVal nErrorNumber As Short, ByVal sMessage As String)
        MyBase.New(sMessage)
    End Sub
End Class
End Namespace
