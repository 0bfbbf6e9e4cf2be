' Holds one profile's name, description, host, credentials and local and remote folders as plain
' public strings.
Namespace AutoFTPManager
Friend Class clsProfileConflict
    Public m_sProfileName As String
    Public m_sProfileDesc As String
    Public m_sHostname As String
    Public m_sUsername As String
    Public m_sPassword As String
    Public m_sLocalFolder As String
    Public m_sRemoteFolder As String

    Public Sub New()
    End Sub
End Class
End Namespace
