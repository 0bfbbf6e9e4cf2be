Imports AutoFTPManager.AFMProfileFunctions.modProfile
Namespace AutoFTPManager
Public Class frmquickwizard
    Inherits System.Windows.Forms.Form

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

    End Sub

    ''' <summary>
    ''' On load, the form points its help at index.htm and sets the startup checkbox from the stored
    ''' quick-start value.
    ''' </summary>
    Private Sub frmquickwizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetHelpString(Me, "index.htm")
        ' Only a stored value of exactly 1 ticks the box; any other returned value leaves it
        ' cleared.
        If GetAppKeyValue(AFMRegData.QUICKSTART) = 1 Then
            Chkstartup.Checked = True
        Else
            Chkstartup.Checked = False
        End If
    End Sub
End Class
End Namespace
