' Stand-in for the COM object "WScript.Shell" (the Windows Script Host's shell object, not to be
' had here), which the program makes with CreateObject: the member that it calls. Mono's
' CreateObject finds this class by its ProgId among the assemblies beside the program.

Imports System.Diagnostics
Imports System.Runtime.InteropServices

Namespace WScript

    <ProgId("WScript.Shell")> _
    Public Class Shell

        ''' <summary>
        ''' Starts the command line's program with the rest of the line as its arguments, without
        ''' waiting for it, and returns 0. A program that is not there fails to start, with an
        ''' exception, as on Windows.
        ''' </summary>
        Public Function Run(ByVal Command As String) As Integer
            Dim sLine As String = Command.Trim()
            Dim sProgram As String
            Dim sArguments As String = ""
            Dim iEnd As Integer
            If sLine.StartsWith("""") Then
                iEnd = sLine.IndexOf(""""c, 1)
                If iEnd < 0 Then iEnd = sLine.Length
                sProgram = sLine.Substring(1, iEnd - 1)
                iEnd += 1
            Else
                iEnd = sLine.IndexOf(" "c)
                If iEnd < 0 Then iEnd = sLine.Length
                sProgram = sLine.Substring(0, iEnd)
            End If
            If iEnd < sLine.Length Then sArguments = sLine.Substring(iEnd).Trim()
            Dim oStart As New ProcessStartInfo(sProgram, sArguments)
            oStart.UseShellExecute = False
            Process.Start(oStart).Dispose()
            Return 0
        End Function

    End Class

End Namespace
