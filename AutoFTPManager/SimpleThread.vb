' Wraps a delegate and a clsSynchThreading object in a private holder whose work method calls the
' delegate with that object, and returns a thread bound to work. The thread is not started here,
' so the caller must call Start, and the delegate's return value is discarded.
Option Strict On
Option Explicit On 
Namespace AutoFTPManager
Public Module SimpleThread
    Public Function CreateThread(ByVal objDelFun As delSynchronize, ByRef objMainThread As clsSynchThreading) As System.Threading.Thread
        Dim args As New Args()
        args.objDelFun = objDelFun
        args.objThread = objMainThread
        Return New Threading.Thread(AddressOf args.work)
    End Function

    Private Class Args
        Public iType As Integer
        Public objThread As clsSynchThreading
        Public objDelFun As delSynchronize
        Public Sub New()
        End Sub


        Public Sub work()
            objDelFun.Invoke(objThread)
        End Sub
    End Class

    Public Delegate Function delSynchronize(ByRef objMainThread As clsSynchThreading) As Object

End Module
End Namespace
