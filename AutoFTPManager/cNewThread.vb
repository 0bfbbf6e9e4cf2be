' Wraps a string-taking function and its argument as a thread body. CreateThread returns the
' thread unstarted, so callers must call Start, and the function's return value is dropped.
Imports System.Threading
Namespace AutoFTPManager
Public Class cNewThread
    Delegate Function StartFunction(ByVal o As String) As Object
    Private Class Args
        Public sArg As String
        Public startRoutine As cNewThread.StartFunction
        Sub work()
            startRoutine(sArg)
        End Sub
    End Class

    Public Shared Function CreateThread(ByVal startRoutine As StartFunction, ByVal arg As Object) As Thread
        Dim oArgs As New Args
        oArgs.sArg = arg
        oArgs.startRoutine = startRoutine
        Return New Thread(AddressOf oArgs.work)
    End Function
End Class
End Namespace
