' Turns text into Base64 Rijndael ciphertext and back, using a key string padded or cut to a legal
' key length. Encrypt and Decrypt each call GetLegalKey, load the result into the shared
' myCryptoService, and fill the IV with the key's leading bytes, so the same key string always
' gives the same IV. Both move data through a CryptoStream in buffer-sized chunks. Text is
' converted with the Default encoding and the key with ASCII.
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace AutoFTPManager
Public Class cEncryption
    Public myCryptoService As New RijndaelManaged

    ''' <summary>
    ''' Steps up from MinSize by SkipSize until the key's bit length fits or MaxSize is reached,
    ''' then pads with spaces or truncates. Example: a 20-character key is 160 bits, so 128 steps up
    ''' to 192 and the key is padded to 24 bytes. Keys over 32 characters are cut to 32.
    ''' </summary>
    Public Function GetLegalKey(ByVal key As String) As Byte()
        Dim sTemp As String
        If myCryptoService.LegalKeySizes.Length > 0 Then
            Dim lessSize As Integer = 0, moreSize As Integer = myCryptoService.LegalKeySizes(0).MinSize
            While (key.Length * 8) > moreSize AndAlso moreSize < myCryptoService.LegalKeySizes(0).MaxSize
                lessSize = moreSize
                moreSize += myCryptoService.LegalKeySizes(0).SkipSize
            End While
            sTemp = key.PadRight(moreSize \ 8, " "c).Substring(0, moreSize \ 8)
        Else
            sTemp = key
        End If

        ' convert the secret key to byte array.
        Return ASCIIEncoding.ASCII.GetBytes(sTemp)
    End Function

    Public Function Encrypt(ByVal vText As String, ByVal vKey As String) As String
        Try
            Dim cipherText(), IV(), key() As Byte

            Dim msEncrypt As New MemoryStream
            ' In VB an empty string also equals Nothing, so both return an empty string.
            If vText = Nothing Then
                Encrypt = ""
                Exit Function
            End If

            msEncrypt.Write(ASCIIEncoding.Default.GetBytes(vText), 0, ASCIIEncoding.Default.GetBytes(vText).Length)
            msEncrypt.Position = 0

            Dim msOutputStream As New MemoryStream
            cipherText = New Byte(4096) {}

            key = GetLegalKey(vKey)
            myCryptoService.Key = key
            ' The IV is one block long, which is 16 bytes at the default block size. The key is at
            ' least that long, so the copy always has enough bytes.
            IV = New Byte(myCryptoService.BlockSize \ 8 - 1) {}
            Array.Copy(key, IV, IV.Length)
            myCryptoService.IV = IV

            Dim encryptor As ICryptoTransform = myCryptoService.CreateEncryptor()
            Dim csEncrypt As New CryptoStream(msOutputStream, encryptor, CryptoStreamMode.Write)

            Dim bytesRead As Integer = msEncrypt.Read(cipherText, 0, cipherText.Length)
            While bytesRead > 0
                csEncrypt.Write(cipherText, 0, bytesRead)
                bytesRead = msEncrypt.Read(cipherText, 0, cipherText.Length)
            End While

            ' Writes the padded last block. Without this call the output would lack its final
            ' block.
            csEncrypt.FlushFinalBlock()

            Encrypt = Convert.ToBase64String(msOutputStream.ToArray())

            csEncrypt.Close()
            msEncrypt.Close()


        Catch ex As CryptographicException
            Throw ex
        End Try
    End Function

    Public Function Decrypt(ByVal vText As String, ByVal vkey As String) As String
        Try
            Dim cipherText(), IV(), key() As Byte

            Dim msDecrypt As New MemoryStream
            If vText = Nothing Then
                Decrypt = ""
                Exit Function
            End If

            Try
                ' Input that is not valid Base64 throws here, before any decryption starts.
                msDecrypt.Write(Convert.FromBase64String(vText), 0, Convert.FromBase64String(vText).Length)
            Catch ex As Exception
                Throw (ex)
            End Try
            msDecrypt.Position = 0

            Dim msOutputStream As New MemoryStream
            cipherText = New Byte(4096) {}

            key = GetLegalKey(vkey)

            myCryptoService.Key = key
            IV = New Byte(myCryptoService.BlockSize \ 8 - 1) {}
            Array.Copy(key, IV, IV.Length)
            myCryptoService.IV = IV

            Dim decryptor As ICryptoTransform = myCryptoService.CreateDecryptor
            Dim csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)

            Dim bytesRead As Integer = csDecrypt.Read(cipherText, 0, cipherText.Length)
            While bytesRead > 0
                msOutputStream.Write(cipherText, 0, bytesRead)
                bytesRead = csDecrypt.Read(cipherText, 0, cipherText.Length)
            End While

            ' This must use the same Default encoding as Encrypt, or non-ASCII text would not
            ' round-trip.
            Decrypt = ASCIIEncoding.Default.GetString(msOutputStream.ToArray)

            msDecrypt.Close()
            msOutputStream.Close()

        Catch ex As CryptographicException
            Throw ex
        End Try
    End Function
End Class
End Namespace
