Option Strict On
Namespace AutoFTPManager
''' <summary>
''' Borderless splash image; its designer timer is enabled with a 5000 ms interval.
''' </summary>
Public Class frmsplash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
End Namespace
