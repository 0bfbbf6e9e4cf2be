Namespace AutoFTPManager
Friend Module moduleReg

    Public Enum RegCmd
        RC_REGISTER = 0          ' lParam = RegStruct*
        RC_ABOUT = 1             ' lParam = 0
        RC_PROMOTIONAL = 2       ' lParam = 0
        RC_CHECKFORUPGRADES = 3  ' lParam = 0
        RC_CHECKONLY = 4         ' lParam = 0
        RC_ENTERSERIAL = 5       ' lParam = 0
        RC_NEWSLETTER = 6        ' lParam = 0
    End Enum

    Public Enum RegStatus
        DR_REGISTERED = 0
        DR_REGISTERED_NOTACTIVATED = 1
        DR_NOTREGISTERED_NOTEXPIRED = 2
        DR_NOTREGISTERED_EXPIRED = 3
        DR_DLL_NOT_LOADED = 4
    End Enum

    Private Declare Function DoReg Lib "DSRegAFM.dll" (ByVal hwndParent As Integer, ByVal nShow As Integer, ByVal szChallenge() As Byte) As Integer
    Private Declare Function GetProductName Lib "DSRegAFM.dll" (ByVal szProductName As String, ByVal nSize As Integer) As Integer
    Public Declare Function GetProductVersion Lib "DSRegAFM.dll" (ByVal szProductVersion As String, ByVal nSize As Integer) As Integer
    Private Declare Function CanClose Lib "DSRegAFM.dll" (ByVal hwndParent As Integer) As Integer

    'pad key placeholder: 64 key bytes followed by a terminating null
    Private m_abyPad() As Byte = New Byte(64) {}
    Function RegGetProductName() As String
        On Error GoTo L0
        ' The native call fills a 128-character buffer of Chr(0). The unused tail is then
        ' stripped.
        Dim sRetStr As String = "", cch = 128
        sRetStr = New String(Chr(0), cch)
        GetProductName(sRetStr, cch)
        Return (TrimNullChars(sRetStr))
L0:
        Return Nothing

    End Function

    Function RegGetProductVersion() As String
        On Error GoTo L0
        Dim sRetStr As String = "", cch = 128
        sRetStr = New String(Chr(0), cch)
        GetProductVersion(sRetStr, cch)
        Return (TrimNullChars(sRetStr))
L0:
        Return Nothing

    End Function
    Function RegDoReg(ByRef lParentHWND As Integer, ByRef rc As RegCmd) As RegStatus
        On Error GoTo L0

        ' Both buffers are 65 bytes: indexes 0 to 63 hold data and index 64 is set to zero after
        ' each loop, when i has reached 64.
        Dim abyChallenge(64) As Byte, ret As RegStatus, i As Short

        'generate 64 random bytes (the challenge) 
        Dim abyRandom(63) As Byte
        ' A fresh random challenge is made on every call, so each call also costs one DoReg round
        ' trip.
        Dim oRng As New System.Security.Cryptography.RNGCryptoServiceProvider()
        oRng.GetBytes(abyRandom)
        oRng.Dispose()
        For i = 0 To 63
            abyChallenge(i) = abyRandom(i)
        Next

        'null terminate only to make up 65 bytes 
        abyChallenge(i) = 0

        'create a "scratchpad" area for the encrypted challenge 
        Dim abyEncrChallenge(64) As Byte

        'encrypt the challenge with our secret key, m_abyPad, using "scratchpad"
        For i = 0 To 63
            abyEncrChallenge(i) = abyChallenge(i) Xor m_abyPad(i)
        Next

        'ensure encrypted challenge has null termination to make up 65 bytes 
        abyEncrChallenge(i) = 0

        'give DSRegAFM.DLL the unecrypted challange 
        ret = DoReg(lParentHWND, rc, abyChallenge)

        'compare the arrivals: if the DLL wasn't given the original 
        'challenge, then it wasn't reception properly, 
        'and we have to assume the app isn't registered. 
        For i = 0 To 63
            ' DoReg's result is trusted only when, after the call, each of the first 64 challenge
            ' bytes equals the original byte XOR m_abyPad, as precomputed in abyEncrChallenge. Any
            ' other content reports DR_NOTREGISTERED_EXPIRED, whatever DoReg returned.
            If abyChallenge(i) <> abyEncrChallenge(i) Then Return RegStatus.DR_NOTREGISTERED_EXPIRED
        Next

        Return ret

' Any runtime error, such as DSRegAFM.dll or one of its entry points not being found, lands here
' and is reported as DR_DLL_NOT_LOADED.
L0:
        Return RegStatus.DR_DLL_NOT_LOADED
    End Function

    Function TrimNullChars(ByRef s As String) As String
        On Error GoTo L0
        Dim i As Integer, c As String
        For i = 1 To Len(s)
            c = Mid(s, i, 1)
            ' Every Chr(0) is dropped, not only trailing ones. For an empty or null-only input the
            ' result stays Nothing, not "".
            If c <> Chr(0) Then TrimNullChars = TrimNullChars & c
        Next
        Exit Function
L0:
        Return Nothing
    End Function

    Function RegCanClose(ByVal frm As Form) As Boolean
        ' True only when CanClose returns exactly 1. Any other value means the form may not close.
        Return CBool(IIf(CanClose(CType(frm.Handle, Integer)) = 1, True, False))
    End Function

End Module
End Namespace
