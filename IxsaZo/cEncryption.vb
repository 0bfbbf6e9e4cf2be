Imports System.io
Imports System.Text
Imports System.Security.Cryptography

Public Class cEncryption
	Public myCryptoService As New RijndaelManaged
	'instance a cryptoservice variable.
	Public Function GetLegalKey(ByVal key As String) As Byte()
		Dim sTemp As String
		'If the length of supplied key isn't 
		'a legal key size, pad the key with space characters to 
		'make it so.
		If myCryptoService.LegalKeySizes.Length > 0 Then
			'Key sizes are in bits.
			Dim lessSize As Integer = 0, moreSize As Integer = myCryptoService.LegalKeySizes(0).MinSize
			While (key.Length * 8 > moreSize) AndAlso moreSize < myCryptoService.LegalKeySizes(0).MaxSize
				lessSize = moreSize
				moreSize += myCryptoService.LegalKeySizes(0).SkipSize
			End While
			sTemp = key.PadRight(moreSize \ 8, " "c).Substring(0, moreSize \ 8)

		Else
			sTemp = key
		End If
		'Convert the string into a byte array.
		GetLegalKey = ASCIIEncoding.ASCII.GetBytes(sTemp)
	End Function

	'************************************************'
	'here begins public block for encryption and decryption.	
	Public Function Encrypt(ByVal vText As String, ByVal vKey As String) As String
		Try
			'will create encrypt	
			Dim inputByteArray() As Byte 'Holds byte values to be returned.
			Dim cs As CryptoStream 'We need a cryptostream object
			Dim mStream As New MemoryStream 'we'll need a memory stream to hold te data.
			'Add the string that is to be encrypted into the 'memory stream.
			If vText = Nothing Then Encrypt = "" : Exit Function
			mStream.Write(Encoding.Default.GetBytes(vText), 0, Encoding.Default.GetBytes(vText).Length)
			mStream.Position = 0 'set seek pointer back to zero.

			'We now need an output stream to store to encrypted text in.
			Dim outputStream As New MemoryStream
			'Create a buffer and set it to 4096 bytes long.
			ReDim inputByteArray(4096)
			'Create a key.
			Dim key As Byte() = GetLegalKey(vKey)
			'Set the algorithm key and IV
			myCryptoService.Key = key
			Dim IV(myCryptoService.BlockSize \ 8 - 1) As Byte
			Array.Copy(key, IV, IV.Length)
			myCryptoService.IV = IV
			Dim tempInt As Integer

			'now loop through memory stream and transform the data sent to it by cryptostream
			Dim crypto As ICryptoTransform = myCryptoService.CreateEncryptor

			'"CreateEncryptor()" will determine what algorithm and key to return based on 
			'the supplied parameters.  As specified myCryptoService should be initialized 
			'as RijndaelManaged.
			cs = New CryptoStream(outputStream, crypto, CryptoStreamMode.Write)
			'Write the encrypted text contained in the memory stream
			'into the output stream.
			tempInt = mStream.Read(inputByteArray, 0, inputByteArray.Length)
			Do Until tempInt = 0
				cs.Write(inputByteArray, 0, tempInt)
				tempInt = mStream.Read(inputByteArray, 0, inputByteArray.Length)
			Loop
			'Write remaining data loaded in crypto buffer
			cs.FlushFinalBlock()
			Encrypt = Convert.ToBase64String(outputStream.ToArray())
			cs.Close()
			mStream.Close()
		Catch ce As CryptographicException
			Throw ce
		End Try
	End Function

	Public Function Decrypt(ByVal vText As String, ByVal vkey As String) As String
		Try
			Dim inputByteArray() As Byte 'will hold value of input byte will need to be resized before read. Will use bytealias.length value.
			Dim cs As CryptoStream 'We will need a cryptostream object
			Dim mStream As New MemoryStream 'We'll read the data into a memory stream object
			If vText = Nothing Then Decrypt = "" : Exit Function
			'Add the Base64-encoded string into
			'the memory stream.
			Try
				mStream.Write(Convert.FromBase64String(vText), 0, Convert.FromBase64String(vText).Length)
			Catch ex As Exception
				Throw ex
			End Try
			'Set the pointer back to the beginning.
			mStream.Position = 0
			'Create a second memory stream to serve
			'as the output for the decrypted result.

			Dim outputStream As New MemoryStream
			'Create a buffer and set it to 4096 bytes long.
			ReDim inputByteArray(4096)

			'Create a key.
			Dim key As Byte() = GetLegalKey(vkey)
			myCryptoService.Key = key
			Dim IV(myCryptoService.BlockSize \ 8 - 1) As Byte
			Array.Copy(key, IV, IV.Length)
			myCryptoService.IV = IV
			'"CreateDecryptor()" will determine what algorithm and key to test based on 
			'the supplied parameters.  

			Dim crypto As ICryptoTransform = myCryptoService.CreateDecryptor
			'Create our decryption stream.
			cs = New CryptoStream(mStream, crypto, CryptoStreamMode.Read)

			Dim tempInt As Integer
			tempInt = cs.Read(inputByteArray, 0, inputByteArray.Length)

			Do Until tempInt = 0
				outputStream.Write(inputByteArray, 0, tempInt)
				tempInt = cs.Read(inputByteArray, 0, inputByteArray.Length)
			Loop
			Decrypt = ASCIIEncoding.Default.GetString(outputStream.ToArray())
			mStream.Close()
			outputStream.Close()
		Catch ce As CryptographicException
			Throw ce
		End Try
	End Function
End Class
