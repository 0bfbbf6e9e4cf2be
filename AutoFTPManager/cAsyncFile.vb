' Opens one file through a FileStream shared by a line reader and a line writer. Open must run
' first, because ReadLine, PrintLine and EOF use the fields it sets. ReadLine keeps an estimated
' count of bytes read, and EOF compares that count with the file's current length on disk, looked
' up by name. On a thread abort each method closes whatever streams exist, and the abort is still
' raised again when the catch block ends.
Imports System.IO
Namespace AutoFTPManager
Public Class cAsyncFile

    Private m_oFileStream As FileStream
    Private m_oStreamReader As StreamReader
    Private m_oStreamWriter As StreamWriter

    ''' <summary>
    ''' Estimated bytes consumed by ReadLine and compared by EOF; Close resets it to 0.
    ''' </summary>
    Private m_nBytesRead As Long

    ''' <summary>
    ''' Kept so ReadLine and EOF can get the file length by name through FileLen.
    ''' </summary>
    Private m_sFileName As String

    ''' <summary>
    ''' Any other error from opening the file closes the stream and reaches the caller with the
    ''' other fields partly set.
    ''' </summary>
    Public Function Open(ByVal sFileName As String, ByVal OpenMode As System.IO.FileMode) As FileStream
        Try
            m_sFileName = sFileName
            m_oFileStream = New FileStream(sFileName, OpenMode)
            m_oStreamReader = New StreamReader(m_oFileStream)
            ' Reader and writer wrap the same stream and share its position; the reader buffers
            ' ahead, so the position can lie past the last line returned.
            m_oStreamWriter = New StreamWriter(m_oFileStream)
            Return m_oFileStream
        Catch ex As System.Threading.ThreadAbortException
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
            End If
            If m_oStreamReader IsNot Nothing Then
                m_oStreamReader.Close()
            End If
            If m_oStreamWriter IsNot Nothing Then
                m_oStreamWriter.Close()
            End If
        Catch ex As Exception
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
                m_oFileStream = Nothing
            End If
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Declared without a return type, so it returns Object, and the value is Nothing.
    ''' </summary>
    Public Function Close()
        Try
            m_nBytesRead = 0
            If m_oFileStream IsNot Nothing Then
                ' The writer closes first so its buffered text is flushed while the stream is
                ' open; if the stream cannot write, the objects are dropped without being closed.
                If m_oFileStream.CanWrite = True Then
                    m_oStreamWriter.Close()
                    m_oStreamReader.Close()
                    m_oFileStream.Close()
                End If
                m_oStreamWriter = Nothing
                m_oStreamReader = Nothing
                m_oFileStream = Nothing
            End If
        Catch ex As System.Threading.ThreadAbortException
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
            End If
            If m_oStreamReader IsNot Nothing Then
                m_oStreamReader.Close()
            End If
            If m_oStreamWriter IsNot Nothing Then
                m_oStreamWriter.Close()
            End If
        Catch ex As Exception
            ' Any other failure while closing is swallowed, and the fields are cleared so a later
            ' Open starts fresh.
            m_oStreamWriter = Nothing
            m_oStreamReader = Nothing
            m_oFileStream = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing at end of file; if Open was never called, the reader is Nothing and the
    ''' NullReferenceException reaches the caller.
    ''' </summary>
    Public Function ReadLine() As String
        Try
            Dim sReadLine As String
            sReadLine = m_oStreamReader.ReadLine()
            If sReadLine IsNot Nothing Then
                ' Adds 2 for the line break that ReadLine strips, so the count equals bytes only
                ' for CR LF endings and one-byte characters. For example, "abc" adds 5. After the
                ' last line the count is set to the file length, and before it stays below it.
                m_nBytesRead = If(m_oStreamReader.Peek() = -1, FileLen(m_sFileName), Math.Min(m_nBytesRead + sReadLine.Length + 2, FileLen(m_sFileName) - 1))
            Else
                ' At end of file the count is set to the file length, so EOF reports True.
                m_nBytesRead = FileLen(m_sFileName)
            End If
            Return sReadLine
        Catch ex As System.Threading.ThreadAbortException
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
            End If
            If m_oStreamReader IsNot Nothing Then
                m_oStreamReader.Close()
            End If
            If m_oStreamWriter IsNot Nothing Then
                m_oStreamWriter.Close()
            End If
        End Try
    End Function
    Public Function PrintLine(ByVal sLine As String)
        Try
            m_oStreamWriter.WriteLine(sLine)
            ' Flushing after each line writes it to the file at once, which also changes the
            ' length EOF reads through FileLen.
            m_oStreamWriter.Flush()
        Catch ex As System.Threading.ThreadAbortException
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
            End If
            If m_oStreamReader IsNot Nothing Then
                m_oStreamReader.Close()
            End If
            If m_oStreamWriter IsNot Nothing Then
                m_oStreamWriter.Close()
            End If
        End Try
    End Function
    Public Function EOF() As Boolean
        Try
            ' True once the count reaches or passes the current length; for a 10-byte file this
            ' holds when ReadLine has set the count to 10. Errors other than a thread abort, such
            ' as a missing file, reach the caller.
            If m_nBytesRead = FileLen(m_sFileName) Or m_nBytesRead > FileLen(m_sFileName) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Threading.ThreadAbortException
            If m_oFileStream IsNot Nothing Then
                m_oFileStream.Close()
            End If
            If m_oStreamReader IsNot Nothing Then
                m_oStreamReader.Close()
            End If
            If m_oStreamWriter IsNot Nothing Then
                m_oStreamWriter.Close()
            End If
        End Try
    End Function
End Class
End Namespace
