' Maps file extensions to icon handles and to descriptive text by reading HKEY_CLASSES_ROOT. The
' two getHndToIcon functions follow extension, then ProgID, then DefaultIcon, then ExtractIconEx.
' The second one also tries the ProgID's CLSID under HKLM when DefaultIcon has no comma.
' modFnGetSupportedExtentions walks every dot-prefixed HKCR key, and modFnGetSpecificExtInfo
' handles a single extension; both take the ProgID key's default value as the description.
' getHndToIcon leaves the icon file and index it parsed in the module fields szIconFilenm and
' iIconIndex.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Ras
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Namespace AutoFTPManager
''' <summary>
''' The lookup goes from HKCR\&lt;ext&gt; to its default value, then to that key's DefaultIcon
''' value, a "path,index" string. Any failure falls back to icon 0 of shell32.dll, and the last
''' resort is IntPtr.Zero. The caller owns every returned icon handle; the one of the other size
''' that ExtractIconEx makes alongside is destroyed here.
''' </summary>
Module modIconFromReg

    ''' <summary>
    ''' One entry per extension from modFnGetSupportedExtentions: szExt keeps the leading dot, and
    ''' szInfo holds the description.
    ''' </summary>
    Public Structure udtExtInfo
        Dim szExt As String
        Dim szInfo As String
    End Structure

    ''' <summary>
    ''' Overwritten by every getHndToIcon call that reaches a comma-separated DefaultIcon value.
    ''' getHndToIconForAssociation declares its own local iIconIndex and leaves both fields
    ''' untouched.
    ''' </summary>
    Public iIconIndex As Integer
    Public szIconFilenm As String
    Public Const CSIDL_DESKTOPDIRECTORY As Integer = &H10
    Public Const NOERROR As Integer = 0
    Public Const DI_NORMAL As Integer = 3


    ''' <summary>
    ''' KEY_READ works out to &amp;H20000 Or 1 Or 8 Or &amp;H10 = &amp;H20019; the And Not
    ''' SYNCHRONIZE step leaves it unchanged, because bit &amp;H100000 is not set.
    ''' </summary>
    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const KEY_QUERY_VALUE As Integer = 1
    Public Const ERROR_SUCCESS As Long = 0
    Public Const STANDARD_RIGHTS_READ As Integer = &H20000
    Public Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Public Const KEY_NOTIFY As Integer = &H10
    Public Const SYNCHRONIZE As Integer = &H100000
    Public Const KEY_READ As Integer = ((STANDARD_RIGHTS_READ Or KEY_QUERY_VALUE Or KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not SYNCHRONIZE))

    Declare Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (ByVal hInst As IntPtr, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    ''' <summary>
    ''' With nIcons set to 1, ExtractIconEx writes one large and one small handle through the ByRef
    ''' arguments. The ANSI alias means the path is marshalled as ANSI.
    ''' </summary>
    Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As IntPtr

    ''' <summary>
    ''' Returns the small icon unless bLarge is set. Nothing maps to shell32 icon 0, ".exe" maps to
    ''' icon 2, and anything else goes through the registry. hNoIcon is never assigned, so returning
    ''' it gives IntPtr.Zero.
    ''' </summary>
    Public Function getHndToIcon(ByVal ext As String, Optional ByVal bLarge As Boolean = False) As IntPtr
        Dim mRegKey As RegistryKey
        Dim szFile, szValue As String
        Dim iRet As Integer
        Dim hLibrary As IntPtr = Nothing
        Dim lError As Long

        Dim hIcon As IntPtr = New IntPtr()
        Dim hIconLarge As IntPtr = New IntPtr()
        Dim hIconSmall As IntPtr = New IntPtr()
        Dim hIconEx As IntPtr = New IntPtr()
        Dim hNoIcon As IntPtr
        Dim lRetKeyOpen, lRetKeyGetValue, lRetKeyClose, lRetEnumKeyEx As Long
        Dim mRegCLSID As RegistryKey
        Dim szCLSID, szAux, szSwapDLL As String
        Dim lInStrStatus As Integer
        If ext Is Nothing Then
            Try
                ' Icon index 0 of SHELL32.dll is the fallback that every failure path below
                ' repeats.
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then
                    hIconEx = hIconLarge
                Else
                    hIconEx = hIconSmall
                End If
                ' The If picks the size that was not requested: with bLarge True the small handle
                ' is destroyed, otherwise the large one, so only the returned handle stays alive.
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch ex As Exception
                Return hNoIcon
            End Try
        End If
        ' The comparison runs on the upper-cased extension, so ".exe" and ".Exe" also match, and
        ' for them the registry is never read.
        If ext.ToUpper = ".EXE" Then
            hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 2, hIconLarge, hIconSmall, 1)
            If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
            DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
            Return hIconEx
        End If
        Try
            ' OpenSubKey returns Nothing for an extension that has no key instead of throwing, so
            ' an unknown extension gets past this Try and only fails at the GetValue call below.
            mRegKey = Registry.ClassesRoot.OpenSubKey(ext)
        Catch ex As Exception
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exg As Exception
                mRegKey.Close()
                Return hNoIcon
            End Try
        End Try
        Try
            ' GetValue(Nothing) reads the key's unnamed default value, which is the ProgID; a
            ' default of "txtfile" makes szValue "txtfile". A Nothing mRegKey throws here, and the
            ' Catch sends the call to the shell32 fallback.
            szValue = mRegKey.GetValue(Nothing)
        Catch ex As Exception
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exh As Exception
                Return hNoIcon
            End Try
        End Try

        Dim mSubRegKey As RegistryKey
        Try
            ' A missing default, a missing ProgID key or a missing DefaultIcon subkey each show up
            ' as an exception in the next step, so all three land in this one Catch.
            mRegKey = Registry.ClassesRoot.OpenSubKey(szValue)
            mSubRegKey = mRegKey.OpenSubKey("DefaultIcon")
            szFile = mSubRegKey.GetValue(Nothing)
        Catch ex As Exception
            If mRegKey IsNot Nothing Then mRegKey.Close()
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exj As Exception
                Return hNoIcon
            End Try
        End Try
        ' The keys are closed here only on the success path; the Catch above closes mRegKey
        ' itself.
        mSubRegKey.Close()
        mRegKey.Close()

        ' Example: "C:\App\app.dll,5" has its comma at position 15, so Left takes "C:\App\app.dll"
        ' and the second Split piece "5" becomes index 5. Only the text between the first and
        ' second comma is used, and text after an embedded null is dropped. CInt throws on a
        ' non-numeric index, and no Try surrounds this block, so that exception reaches the
        ' caller.
        lInStrStatus = InStr(szFile, ",")
        If lInStrStatus <> 0 Then
            szIconFilenm = Left(szFile, lInStrStatus - 1)
            Dim SplitStr() As String = Split(szFile, ",")
            Dim SplitAux() As String = Split(SplitStr(1), vbNullChar)
            iIconIndex = CInt(SplitAux(0))
            hLibrary = ExtractIconEx(szIconFilenm, iIconIndex, hIconLarge, hIconSmall, 1)
            DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
            ' A zero handle for the requested size means nothing was found at that index, so
            ' shell32 icon 0 is extracted instead.
            If bLarge = False Then
                If hIconSmall.ToInt32 <> 0 Then
                    Return hIconSmall
                Else
                    Try
                        hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                        If bLarge Then
                            hIconEx = hIconLarge
                        Else
                            hIconEx = hIconSmall
                        End If
                        DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                        Return hIconEx
                    Catch inner As Exception
                        Return hNoIcon
                    End Try
                End If
            Else
                If hIconLarge.ToInt32 <> 0 Then
                    Return hIconLarge
                Else
                    Try
                        hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                        If bLarge Then
                            hIconEx = hIconLarge
                        Else
                            hIconEx = hIconSmall
                        End If
                        DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                        Return hIconEx
                    Catch inner As Exception
                        Return hNoIcon
                    End Try
                End If
            End If

        Else
            ' A DefaultIcon value without a comma is not treated as a path; it goes straight to
            ' shell32 icon 0.
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then
                    hIconEx = hIconLarge
                Else
                    hIconEx = hIconSmall
                End If
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch inner As Exception
                Return hNoIcon
            End Try
        End If

    End Function

    ''' <summary>
    ''' The array grows by one element for each dot-prefixed key, so every match copies it with
    ''' ReDim Preserve. If HKCR holds no such key, the array is never dimensioned and Nothing is
    ''' returned.
    ''' </summary>
    Public Function modFnGetSupportedExtentions() As udtExtInfo()
        Dim mRegKey As RegistryKey
        Dim szFileType As String
        Dim udtSupportedExt() As udtExtInfo
        Dim Enumerator As IEnumerator = Registry.ClassesRoot.GetSubKeyNames.GetEnumerator
        Enumerator.Reset()
        While Enumerator.MoveNext
            szFileType = Enumerator.Current
            If szFileType.StartsWith(".") Then
                If udtSupportedExt Is Nothing Then
                    ReDim udtSupportedExt(0)
                Else
                    ReDim Preserve udtSupportedExt(udtSupportedExt.Length)
                End If
                udtSupportedExt(udtSupportedExt.Length - 1).szExt = szFileType
                'get the info
                Try
                    mRegKey = Registry.ClassesRoot.OpenSubKey(szFileType)
                    Dim szInfo As String = mRegKey.GetValue(Nothing)
                    ' The ProgID from the extension key's default value is opened next. If that
                    ' default is missing, OpenSubKey throws, and the Catch supplies the fallback
                    ' text.
                    mRegKey = Registry.ClassesRoot.OpenSubKey(szInfo)
                    Dim szText As String = mRegKey.GetValue(Nothing)
                    ' And evaluates both sides, but a Nothing szText still does not throw, because
                    ' VB treats Nothing = "" as True; so Nothing and "" both produce the fallback.
                    ' For ".pdf" the fallback is "PDF File".
                    If (Not szText Is Nothing) And (Not szText = "") Then
                        udtSupportedExt(udtSupportedExt.Length - 1).szInfo = szText
                    Else
                        udtSupportedExt(udtSupportedExt.Length - 1).szInfo = szFileType.Substring(1).ToUpper() + " File"
                    End If
                    mRegKey.Close()
                Catch ex As Exception
                    udtSupportedExt(udtSupportedExt.Length - 1).szInfo = szFileType.Substring(1).ToUpper() + " File"
                    If mRegKey IsNot Nothing Then mRegKey.Close()
                End Try
            End If
        End While
        Return udtSupportedExt
    End Function

    ''' <summary>
    ''' Uses the same lookup as the enumeration, but the fallback keeps the leading dot: ".pdf"
    ''' gives ".PDF File", where modFnGetSupportedExtentions gives "PDF File" through Substring(1).
    ''' </summary>
    Public Function modFnGetSpecificExtInfo(ByVal szExt As String) As String
        Dim mRegKey As RegistryKey
        Try
            mRegKey = Registry.ClassesRoot.OpenSubKey(szExt)
            Dim szInfo As String = mRegKey.GetValue(Nothing)
            mRegKey = Registry.ClassesRoot.OpenSubKey(szInfo)
            Dim szText As String = mRegKey.GetValue(Nothing)
            If (Not szText Is Nothing) And (Not szText = "") Then
                modFnGetSpecificExtInfo = szText
            Else
                modFnGetSpecificExtInfo = szExt.ToUpper() + " File"
            End If
            mRegKey.Close()
        Catch ex As Exception
            modFnGetSpecificExtInfo = szExt.ToUpper() + " File"
            If mRegKey IsNot Nothing Then mRegKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs the same way as getHndToIcon up to the DefaultIcon value, except that the parsed index
    ''' stays local. When that value has no comma, the class's DefaultIcon under
    ''' HKLM\SOFTWARE\Classes\CLSID is tried before falling back.
    ''' </summary>
    Public Function getHndToIconForAssociation(ByVal ext As String, Optional ByVal bLarge As Boolean = False) As IntPtr
        Dim mRegKey As RegistryKey
        Dim szFile, szValue As String
        Dim iRet As Integer
        Dim hLibrary As IntPtr = Nothing
        Dim lError As Long

        Dim hIcon As IntPtr = New IntPtr()
        Dim hIconLarge As IntPtr = New IntPtr()
        Dim hIconSmall As IntPtr = New IntPtr()
        Dim hIconEx As IntPtr = New IntPtr()
        Dim hNoIcon As IntPtr
        Dim lRetKeyOpen, lRetKeyGetValue, lRetKeyClose, lRetEnumKeyEx As Long
        Dim mRegCLSID As RegistryKey
        Dim szCLSID, szAux, szSwapDLL As String
        Dim lInStrStatus As Integer
        Dim iIconIndex As Integer
        If ext Is Nothing Then
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then
                    hIconEx = hIconLarge
                Else
                    hIconEx = hIconSmall
                End If
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch ex As Exception
                Return hNoIcon
            End Try
        End If
        If ext.ToUpper = ".EXE" Then
            hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 2, hIconLarge, hIconSmall, 1)
            If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
            DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
            Return hIconEx
        End If
        Try
            mRegKey = Registry.ClassesRoot.OpenSubKey(ext)
        Catch ex As Exception
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then
                    hIconEx = hIconLarge
                Else
                    hIconEx = hIconSmall
                End If
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exg As Exception
                mRegKey.Close()
                Return hNoIcon
            End Try
        End Try
        Try
            szValue = mRegKey.GetValue(Nothing)
        Catch ex As Exception
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then
                    hIconEx = hIconLarge
                Else
                    hIconEx = hIconSmall
                End If
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exh As Exception
                Return hNoIcon
            End Try
        End Try

        Dim mSubRegKey As RegistryKey
        Try
            mRegKey = Registry.ClassesRoot.OpenSubKey(szValue)
            mSubRegKey = mRegKey.OpenSubKey("DefaultIcon")
            szFile = mSubRegKey.GetValue(Nothing)
        Catch ex As Exception
            If mRegKey IsNot Nothing Then mRegKey.Close()
            Try
                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                If bLarge Then hIconEx = hIconLarge Else hIconEx = hIconSmall
                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                Return hIconEx
            Catch exj As Exception
                Return hNoIcon
            End Try
        End Try
        mSubRegKey.Close()
        mRegKey.Close()

        lInStrStatus = InStr(szFile, ",")
        ' InStr returns 0 for a Nothing szFile as well as for a value without a comma, so a
        ' DefaultIcon key with no default value also takes the CLSID branch.
        If lInStrStatus <> 0 Then
            ' szSwapDLL is the text before the first comma, the same result Left gives in
            ' getHndToIcon; "a.dll,5" gives "a.dll" and index 5.
            Dim SplitStr() As String = szFile.Split(New Char() {CChar(",")})
            szSwapDLL = SplitStr(0)
            Dim SplitAux() As String = Split(szFile, ",")
            Dim SplitAux2() As String = Split(SplitAux(1), vbNullChar)
            iIconIndex = CInt(SplitAux2(0))
            hLibrary = ExtractIconEx(szSwapDLL, iIconIndex, hIconLarge, hIconSmall, 1)
            DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
            If bLarge = False Then
                If hIconSmall.ToInt32 <> 0 Then
                    Return hIconSmall
                Else
                    Try
                        hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                        If bLarge Then
                            hIconEx = hIconLarge
                        Else
                            hIconEx = hIconSmall
                        End If
                        DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                        Return hIconEx
                    Catch inner As Exception
                        Return hNoIcon
                    End Try
                End If
            Else
                If hIconLarge.ToInt32 <> 0 Then
                    Return hIconLarge
                Else
                    Try
                        hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                        If bLarge Then
                            hIconEx = hIconLarge
                        Else
                            hIconEx = hIconSmall
                        End If
                        DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                        Return hIconEx
                    Catch inner As Exception
                        Return hNoIcon
                    End Try
                End If
            End If
        Else
            'no dll, so either an app, or exe
            'get the clsid of the association
            Try
                'open classesroot
                mRegKey = Registry.ClassesRoot.OpenSubKey(szValue)
                'open subkey clsid
                mSubRegKey = mRegKey.OpenSubKey("CLSID")
                ' The ProgID's CLSID subkey holds a class ID string, and that string names a
                ' subkey of HKLM\SOFTWARE\Classes\CLSID, opened next.
                szCLSID = mSubRegKey.GetValue(Nothing)
                mSubRegKey.Close()
                mRegKey.Close()
                'open local machine-classes-clsid-szclsid
                mRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\CLSID")
                mSubRegKey = mRegKey.OpenSubKey(szCLSID)
                Dim mSubRegKey2 As RegistryKey
                'open subkey defaulticon
                mSubRegKey2 = mSubRegKey.OpenSubKey("DefaultIcon")
                ' szCLSID is reused here: from this point it holds the class's DefaultIcon
                ' "path,index" value, not the class ID.
                szCLSID = mSubRegKey2.GetValue(Nothing)
                mSubRegKey2.Close()

                mSubRegKey.Close()
                mRegKey.Close()

                ' This value is parsed exactly as the ProgID's DefaultIcon was above.
                lInStrStatus = InStr(szCLSID, ",")
                If lInStrStatus <> 0 Then
                    Dim SplitStr() As String = szCLSID.Split(New Char() {CChar(",")})
                    szSwapDLL = SplitStr(0)
                    Dim SplitAux() As String = Split(szCLSID, ",")
                    Dim SplitAux2() As String = Split(SplitAux(1), vbNullChar)
                    iIconIndex = CInt(SplitAux2(0))
                    hLibrary = ExtractIconEx(szSwapDLL, iIconIndex, hIconLarge, hIconSmall, 1)
                    DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                    If bLarge = False Then
                        If hIconSmall.ToInt32 <> 0 Then
                            Return hIconSmall
                        Else
                            Try
                                hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                                If bLarge Then
                                    hIconEx = hIconLarge
                                Else
                                    hIconEx = hIconSmall
                                End If
                                DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                                Return hIconEx
                            Catch inner As Exception
                                Return hNoIcon
                            End Try

                        End If
                    Else
                        ' In the large case the large handle is returned if it is nonzero.
                        ' Otherwise shell32 icon 0 is extracted, its small handle destroyed, and
                        ' its large handle returned.
                        If hIconLarge.ToInt32 <> 0 Then Return hIconLarge
                        hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                        DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                        Return hIconLarge
                    End If
                Else
                    ' A class DefaultIcon value without a comma falls back to shell32 icon 0.
                    hLibrary = ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", 0, hIconLarge, hIconSmall, 1)
                    If bLarge Then
                        hIconEx = hIconLarge
                    Else
                        hIconEx = hIconSmall
                    End If
                    DestroyIcon(If(bLarge, hIconSmall, hIconLarge))
                    Return hIconEx
                End If
            Catch ex As Exception
                ' Unlike the earlier steps, any failure in the CLSID chain, such as a ProgID with
                ' no CLSID subkey, returns the zero handle instead of a shell32 icon.
                Return hNoIcon
            End Try
        End If
    End Function

End Module
End Namespace
