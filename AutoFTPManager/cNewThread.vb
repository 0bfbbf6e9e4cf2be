Imports System.Threading
Namespace AutoFTPManager
Public Class cNewThread
    Delegate Function StartFunction(ByVal o As String) As Object
    Private Class Args
        Public o As String
        Public s As cNewThread.StartFunction
        Sub work()
            s(o)
        End Sub
    End Class

    ''' <summary>
    ''' The thread is created but not started; the caller must call Start.
    ''' </summary>
    Public Shared Function CreateThread(ByVal s As StartFunction, ByVal arg As Object) As Thread
        Dim a As New Args
        ' Stored as a string for the start function, whose return value is discarded.
        a.o = arg
        a.s = s
        Dim t As New Thread(AddressOf a.work)
        Return CType(t, Thread)
    End Function
End Class
End Namespace
