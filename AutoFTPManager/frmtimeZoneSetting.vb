Namespace AutoFTPManager
Public Class frmtimeZoneSetting
    Inherits System.Windows.Forms.Form
    Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The type argument picks the layout: -1 turns the feature off, 1 selects automatic, 2 selects
    ''' a leading offset and 3 selects a trailing one. Any other value matches no branch and leaves
    ''' the designer defaults.
    ''' </summary>
    Sub New(ByVal m_itimezonetype As Integer, ByVal m_itimezonedifference As Integer)
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'change the default time setting
        Me.dtTimeZoneLeading.Value = Date.Parse("0:0")
        Me.dtTimeZoneMore.Value = Date.Parse("0:0")

        If m_itimezonetype = -1 Then
            Me.chkTimeZone.Checked = False
            ' Turning off the outer panel also blocks the manual settings inside it.
            Me.pnloptions.Enabled = False
        ElseIf m_itimezonetype = 1 Then
            Me.chkTimeZone.Checked = True
            Me.pnloptions.Enabled = True
            Me.pnlTZSetting.Enabled = False
            Me.optauto.Checked = True
        ElseIf m_itimezonetype = 2 Or m_itimezonetype = 3 Then
            Me.chkTimeZone.Checked = True
            Me.pnloptions.Enabled = True
            Me.pnlTZSetting.Enabled = True
            Me.optauto.Checked = False
            Me.optmanually.Checked = True
            If m_itimezonetype = 2 Then
                Me.opttzmore.Checked = False
                Me.dtTimeZoneMore.Enabled = False
                Me.opttzleading.Checked = True
                Me.dtTimeZoneLeading.Enabled = True
                ' For type 2 the difference is multiplied by -1 before formatting, so a difference
                ' of -90 is passed as 90. Type 3 passes it unchanged.
                Me.dtTimeZoneLeading.Value = Date.Parse(ModFunction.GetHHMMFromString(m_itimezonedifference * -1))
            Else
                Me.opttzleading.Checked = False
                Me.dtTimeZoneLeading.Enabled = False
                Me.opttzmore.Checked = True
                Me.dtTimeZoneMore.Enabled = True
                Me.dtTimeZoneMore.Value = Date.Parse(ModFunction.GetHHMMFromString(m_itimezonedifference))
            End If


        End If
    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'set the icon
        Me.Icon = gfrm_main.Icon
        MyBase.OnLoad(e)
    End Sub

    Private Sub optmanually_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optmanually.CheckedChanged
        ' This only enables the settings panel. Disabling it is left to optauto when that option
        ' becomes checked.
        If Me.optmanually.Checked = True Then
            Me.pnlTZSetting.Enabled = True
        End If
    End Sub

    Private Sub optauto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optauto.CheckedChanged
        If Me.optauto.Checked = True Then
            Me.pnlTZSetting.Enabled = False
        End If
    End Sub

    Private Sub chkTimeZone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTimeZone.CheckedChanged
        ' Turning the option on or off also enables or disables everything inside the options
        ' panel.
        If Me.chkTimeZone.Checked = True Then
            Me.pnloptions.Enabled = True
        Else
            Me.pnloptions.Enabled = False
        End If
    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Private Sub opttzleading_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opttzleading.CheckedChanged
        ' Both tz handlers ignore the Checked value, so they run the same way when their button is
        ' checked or unchecked.
        Me.dtTimeZoneLeading.Enabled = True
        Me.dtTimeZoneMore.Enabled = False
    End Sub

    Private Sub opttzmore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opttzmore.CheckedChanged
        Me.dtTimeZoneLeading.Enabled = False
        Me.dtTimeZoneMore.Enabled = True
    End Sub
End Class
End Namespace
