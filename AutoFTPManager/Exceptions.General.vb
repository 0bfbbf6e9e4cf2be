' Defines an exception that only carries a message, passed to the base Exception.
Namespace AutoFTPManager
Public Class cAbortException
	Inherits System.Exception

	Public Sub New(ByVal sMessage As String)
		MyBase.new(sMessage)
	End Sub


End Class
End Namespace
