' Holds a task's number, name, operation type and m_sFollowedLaunch value as public strings, with
' no logic.
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Namespace AutoFTPManager
Public Class clsTaskInfo

    Public Sub New()
    End Sub

    Public m_sTaskNumber As String
    Public m_sTaskname As String
    Public m_sOperationType As String
    Public m_sFollowedLaunch As String

End Class
End Namespace
