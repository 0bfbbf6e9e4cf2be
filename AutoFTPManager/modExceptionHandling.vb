' Decides whether a caught exception counts as a general I/O or access failure by matching its
' exact runtime type against a fixed list, then falling back to one message text.
Namespace AutoFTPManager
Module modExceptionHandling
    Public Function IsGenIOException(ByVal GotException As Exception) As Boolean
        ' Types are compared exactly, so subclasses of these exceptions that are not listed return
        ' False. A Nothing argument throws.
        If GotException.GetType.Equals(GetType(System.IO.IOException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.DirectoryNotFoundException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.EndOfStreamException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.FileLoadException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.FileNotFoundException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.InternalBufferOverflowException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.IO.PathTooLongException)) = True Then
            Return True
        ElseIf GotException.GetType.Equals(GetType(System.UnauthorizedAccessException)) = True Then
            Return True
        ElseIf GotException.Message = "Illegal characters in path." Then
            Return True
        Else
            Return False
        End If

    End Function
End Module
End Namespace
