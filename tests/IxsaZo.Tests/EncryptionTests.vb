' Encrypting with key "40" changes the text, and a fresh instance decrypts it back with the same
' key. Decrypting with "41" throws a CryptographicException. Encrypting Nothing or decrypting
' empty text gives empty text.
Imports System.Security.Cryptography
Imports Xunit

Public Class EncryptionTests
    <Fact>
    Public Sub EncryptedTextComesBackOnlyWithItsKey()
        Dim oCrypt As New IxsaZo.cEncryption
        Dim sCipher As String = oCrypt.Encrypt("1?site?ftp.example?/data?", "40")
        Assert.NotEqual("1?site?ftp.example?/data?", sCipher)
        Assert.Equal("1?site?ftp.example?/data?", New IxsaZo.cEncryption().Decrypt(sCipher, "40"))
        Assert.ThrowsAny(Of CryptographicException)(Function() oCrypt.Decrypt(sCipher, "41"))
    End Sub

    <Fact>
    Public Sub NothingAndEmptyTextGiveEmptyText()
        Dim oCrypt As New IxsaZo.cEncryption
        Assert.Equal("", oCrypt.Encrypt(Nothing, "40"))
        Assert.Equal("", oCrypt.Decrypt("", "40"))
    End Sub
End Class
