' Plain data record for one FTP directory entry, filled field by field by cFTPDirList.Add and read
' back through its public fields.
Namespace AutoFTPManager
Public Class cFTPDirItem
    Public m_sAttrib As String
    Public m_bDirectory As Boolean
    Public m_bIsLink As Boolean
    Public m_lSize As Long
    Public m_sDate As String
    Public m_dtDate As Date
    Public m_sTime As String
    Public m_sFileName As String
    Public m_sParentDir As String
    Public m_sLinkString As String
End Class
End Namespace
