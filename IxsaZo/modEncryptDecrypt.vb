Option Strict Off
Option Explicit On 

Module modEncryptDecrypt
    '1. The first method below is responsible for encrypting and decrypting
    '   AFM¹s database files and other values of this kind.
    '2. The result of the function is a string.
    Public Function CryptString(ByVal txtString As String, ByVal encrypt As Boolean) As String

        Dim strResult As String
        Dim objEncryption As New cEncryption
        ' We are ready to encrypt or decrypt strings.
        Try

            strResult = txtString
            ' Both directions pass the same value 40, so text encrypted here can only be read back
            ' through this same function with encrypt set to False.
            If (encrypt) = True Then
                Return objEncryption.Encrypt(txtString, 40)
            Else
                Return objEncryption.Decrypt(txtString, 40)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Module
