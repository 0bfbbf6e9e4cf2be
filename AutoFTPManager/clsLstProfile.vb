Namespace AutoFTPManager
Public Class clsLstProfile

    ''' <summary>
    ''' Attaches to another window's handle. CallBackProc fires only while SubClass is True, and
    ''' every message still goes on to the default handling, after handlers may change it through
    ''' ByRef.
    ''' </summary>
    Public Class SubClassing
        Inherits NativeWindow

        Public Event CallBackProc(ByRef m As Message)
        Private m_Subclassed As Boolean = False

        Public Sub New(ByVal handle As IntPtr)
            MyBase.New()
            'Assign a handle so we can intercept the WndProc.
            MyBase.AssignHandle(handle)
        End Sub

        Public Property SubClass() As Boolean
            Get
                Return m_Subclassed
            End Get
            Set(ByVal Value As Boolean)
                m_Subclassed = Value
            End Set
        End Property

        Protected Overrides Sub WndProc(ByRef m As Message)
            'Allow anything not subclassed to be handled by the base
            'class, otherwise it's possible the window will not function
            'as expected.
            Try
                If m_Subclassed Then
                    RaiseEvent CallBackProc(m)
                End If
            Catch ex As Exception
                Application.OnThreadException(ex)
            End Try
            MyBase.WndProc(m)
        End Sub
    End Class
End Class
End Namespace
