Imports System.IO
Imports Xunit

' Writes and reads the program's data files as the program does: one line per record, each
' encrypted with cEncryption and the key 40, the first line holding the record count.
Module DataFiles
    Function TempFile() As String
        Return Path.Combine(Path.GetTempPath(), "ixsazo-" & Guid.NewGuid().ToString("N"))
    End Function

    Sub WriteEncrypted(ByVal sFile As String, ByVal ParamArray lines() As String)
        Dim oCrypt As New IxsaZo.cEncryption
        File.WriteAllLines(sFile, Array.ConvertAll(lines, Function(l) oCrypt.Encrypt(l, "40")))
    End Sub

    Function ReadEncrypted(ByVal sFile As String) As String()
        Dim oCrypt As New IxsaZo.cEncryption
        Return Array.ConvertAll(File.ReadAllLines(sFile), Function(l) oCrypt.Decrypt(l, "40"))
    End Function
End Module
