' Shows a dialog that asks whether to overwrite a file that already exists during a transfer, and
' records the user's choice. The caller fills in the labels with setParameters before showing the
' form, then reads m_iAction after it closes. setParameters shows the local file's own icon on one
' side and asks associateRemoteIcon for an icon looked up by file extension on the other side.
' Each button handler writes one ACTION_ constant and closes the form, and the checkbox turns a
' single choice into its apply-to-all form.
Imports System.IO

Namespace AutoFTPManager
Public Class frmOverWriteFile
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The lblSource* labels show the szDest* arguments and the lblDest* labels show the szSource*
    ''' arguments. Val returns 0 for text it cannot parse, so such sizes take the "0 bytes" branch.
    ''' </summary>
    Public Function setParameters(ByVal bRemoteToLocal As Boolean, ByVal szFileName As String, _
        ByVal szSourceSize As String, ByVal szSourceDate As String, _
        ByVal szDestSize As String, ByVal szDestDate As String, ByVal szLocalFileWithFullPath As String)

        lblFileName.Text = "'" & szFileName & "'"

        If Val(szDestSize) > 0 Then
            ' The "#,#" format adds group separators, so "1234567" becomes "1,234,567 bytes". On
            ' zero it would give an empty string, which is why the Else branch writes "0 bytes"
            ' instead.
            lblSourceSize.Text = Val(szDestSize).ToString("#,#") & " bytes"
        Else
            lblSourceSize.Text = "0 bytes"
        End If
        lblSourceDate.Text = "modified: " & szDestDate

        If Val(szSourceSize) > 0 Then
            lblDestSize.Text = Val(szSourceSize).ToString("#,#") & " bytes"
        Else
            lblDestSize.Text = "0 bytes"
        End If
        lblDestDate.Text = "modified: " & szSourceDate

        ' The local file's own icon is set before the extension-based icon for the other label.
        ' This order lets associateRemoteIcon's fallback copy the local icon if its lookup fails.
        If Not bRemoteToLocal Then
            Try
                Dim objFileInfo As FileInfo = New FileInfo(szLocalFileWithFullPath)
                Dim iLargeIcon As Icon = cIconExtractor.GetLargeIcon(objFileInfo)
                If Not iLargeIcon Is Nothing Then
                    lblDestIcon.Image = iLargeIcon.ToBitmap
                Else
                    Call associateRemoteIcon(szFileName, 2)
                End If
            Catch ex As Exception
                Call associateRemoteIcon(szFileName, 2)
            End Try
            Call associateRemoteIcon(szFileName, 1)
        Else
            Try
                Dim objFileInfo As FileInfo = New FileInfo(szLocalFileWithFullPath)
                Dim iLargeIcon As Icon = cIconExtractor.GetLargeIcon(objFileInfo)
                If Not iLargeIcon Is Nothing Then
                    lblSourceIcon.Image = iLargeIcon.ToBitmap
                Else
                    Call associateRemoteIcon(szFileName, 1)
                End If
            Catch ex As Exception
                Call associateRemoteIcon(szFileName, 1)
            End Try
            Call associateRemoteIcon(szFileName, 2)
        End If
    End Function

    ''' <summary>
    ''' Loads the registry icon for the file's extension into label 1 (source) or label 2
    ''' (destination). Any failure is swallowed.
    ''' </summary>
    Private Function associateRemoteIcon(ByVal szFileName As String, ByVal iWhichLabel As Integer)
        Try
            ' InStr on the reversed name finds the last dot. For "report.txt", the reversed name
            ' has the dot at position 4, and Substring(10 - 4) gives ".txt" with the dot included.
            Dim iReg As Integer = InStr(1, StrReverse(szFileName), ".")
            Dim sExOnly As String
            ' If the name has no dot, sExOnly stays Nothing when it is passed to getHndToIcon.
            If iReg <> 0 Then
                sExOnly = szFileName.Substring(Len(szFileName) - iReg)
            End If
            Dim iconHnd As IntPtr = IntPtr.Zero
            iconHnd = modIconFromReg.getHndToIcon(sExOnly, True) 'True to get Large Icons
            Dim iIcon As System.Drawing.Icon = Icon.FromHandle(iconHnd)
            If iWhichLabel = 1 Then
                lblSourceIcon.Image = iIcon.ToBitmap
            Else
                lblDestIcon.Image = iIcon.ToBitmap
            End If
        Catch ex As Exception
            ' If the lookup fails, an empty target label borrows the other label's image, so both
            ' sides still show an icon.
            If lblSourceIcon.Image Is Nothing And iWhichLabel = 1 Then
                lblSourceIcon.Image = lblDestIcon.Image
            ElseIf lblDestIcon.Image Is Nothing And iWhichLabel = 2 Then
                lblDestIcon.Image = lblSourceIcon.Image
            End If
        End Try
    End Function

    ''' <summary>
    ''' Closing the form without pressing a button leaves this at Cancel.
    ''' </summary>
    Public m_iAction As Integer = ACTION_CANCEL

    Public Const ACTION_YES As Integer = 0
    Public Const ACTION_NO As Integer = 1
    Public Const ACTION_YESTOALL As Integer = 3
    Public Const ACTION_CANCEL As Integer = 4
    Public Const ACTION_RESUME As Integer = 5
    Public Const ACTION_RESUMEALL As Integer = 6
    Public Const ACTION_APPENDDATETIME As Integer = 7
    Public Const ACTION_APPENDDATETIMEALL As Integer = 8

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        ' With the checkbox ticked, Yes becomes Yes to All.
        If chkoverwrite.Checked Then
            m_iAction = ACTION_YESTOALL
        Else
            m_iAction = ACTION_YES
        End If
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        ' With the checkbox ticked, No ends the whole operation as Cancel and does not skip just
        ' this file.
        If chkoverwrite.Checked Then
            m_iAction = ACTION_CANCEL
        Else
            m_iAction = ACTION_NO
        End If
        Me.Close()
    End Sub

    Private Sub btnYesToAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYesToAll.Click
        m_iAction = ACTION_YESTOALL
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        m_iAction = ACTION_CANCEL
        Me.Close()
    End Sub

    Private Sub btnResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResume.Click
        If chkoverwrite.Checked Then
            m_iAction = ACTION_RESUMEALL
        Else
            m_iAction = ACTION_RESUME
        End If
        Me.Close()
    End Sub

    Private Sub btnResumeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResumeAll.Click
        m_iAction = ACTION_RESUMEALL
        Me.Close()
    End Sub

    Private Sub frmOverWriteFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnadddatetime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnadddatetime.Click
        ' Appends the date and time, either for this file only or, with the checkbox ticked, for
        ' all remaining conflicts.
        If chkoverwrite.Checked Then
            m_iAction = ACTION_APPENDDATETIMEALL
        Else
            m_iAction = ACTION_APPENDDATETIME
        End If
        Me.Close()
    End Sub

End Class
End Namespace
