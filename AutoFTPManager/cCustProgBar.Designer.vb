Namespace AutoFTPManager
Partial Public Class cCustProgBar
    Inherits System.Windows.Forms.Control

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.components Is Nothing Then Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tmrProgress As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tmrProgress = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProgress.Interval = 400
        '
        'cCustProgBar
        '
        Me.Size = New System.Drawing.Size(150, 100)

    End Sub

End Class
End Namespace
