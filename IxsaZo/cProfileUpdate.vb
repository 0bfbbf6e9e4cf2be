' Upgrades an encrypted, line-based profile file in place so each record reaches the field layout
' later code reads. Both methods decrypt every line with modEncryptDecrypt.CryptString and copy
' the first line through unparsed. Each later line is split on "?" and padded with default fields
' according to its split size, then everything is re-encrypted over the same file. modifyprofile
' also trims the folder field and rewrites action codes, writing only when its updated flag is
' set; updateprofileactionrule always rewrites. Any exception ends either method silently.
Imports System
Imports System.io
Imports System.collections
Imports System.Security
Imports Microsoft.Win32
Imports System.reflection
Public Class CProfileUpdate
    Public Const g_sTaskFileSep As String = "?"
    ''' <summary>
    ''' Action codes stored in record fields; each WITH_CONF code is its WITHOUT_CONF partner plus
    ''' one. O_UPLOAD_AND_DELETE (18) is also used below as a field index.
    ''' </summary>
    Public Const O_DO_NOTHING = 0
    Public Const O_UPLOAD_WITHOUT_CONF = 1
    Public Const O_UPLOAD_WITH_CONF = 2
    Public Const O_DOWNLOAD_WITHOUT_CONF = 3
    Public Const O_DOWNLOAD_WITH_CONF = 4
    Public Const O_DELETE_LOCAL_WITHOUT_CONF = 5
    Public Const O_DELETE_LOCAL_WITH_CONF = 6
    Public Const O_DELETE_REMOTE_WITHOUT_CONF = 7
    Public Const O_DELETE_REMOTE_WITH_CONF = 8
    Public Const O_DELETE_REMOTE_FOLDER_WITHOUT_CONF = 9
    Public Const O_DELETE_REMOTE_FOLDER_WITH_CONF = 10
    Public Const O_DOWNLOAD_FOLDER_WITHOUT_CONF = 11
    Public Const O_DOWNLOAD_FOLDER_WITH_CONF = 12
    Public Const O_DELETE_LOCAL_FOLDER_WITHOUT_CONF = 13
    Public Const O_DELETE_LOCAL_FOLDER_WITH_CONF = 14
    Public Const O_UPLOAD_FOLDER_WITHOUT_CONF = 15
    Public Const O_UPLOAD_FOLDER_WITH_CONF = 16
    Public Const O_DOWNLOAD_AND_DELETE = 17
    Public Const O_UPLOAD_AND_DELETE = 18

    ''' <summary>
    ''' Upgrades by split size: UBound 35 or 37 is padded to 38, then any record not at 40 gets its
    ''' action codes rewritten and two more fields. A UBound 35 record therefore ends at 40.
    ''' </summary>
    Public Function modifyprofile(ByVal filename As String)
        Dim Index As Integer
        Dim updated As Boolean
        Dim X As Short
        Dim objFSORead As StreamReader
        Dim profiles() As String
        Dim cnt As Integer
        Dim fnameposstart As Short
        Dim fnameposend As Long
        Dim foldername As String
        Dim profiledata() As String
        Dim foldernameCorrected As String
        Dim objFSOWrite As streamwriter
        Try
            objFSORead = New StreamReader(filename)

            ' The array stays one slot longer than the lines read: after k records Index is k+1,
            ' so the loops stop at Index - 1 and the spare slot is never written.
            ReDim Preserve profiles(1)

            'profiles(0) is the number of tasks scheduled.
            Index = 1
            profiles(0) = modEncryptDecrypt.CryptString(objFSORead.ReadLine, False)
            While objFSORead.Peek() <> -1

                ReDim Preserve profiles(Index + 1)
                Index = Index + 1
                profiles(Index - 1) = modEncryptDecrypt.CryptString(objFSORead.ReadLine, False)

            End While


            updated = False
            For X = 1 To Index - 1

                ' The folder field lies between the first "??" and the last "?" before it: in
                ' "a?b?dir/??x", fnameposend is 9, fnameposstart 4, foldername "dir/". Without
                ' "??" the Mid length goes negative, which throws and ends the method before
                ' anything is written.
                fnameposend = InStr(profiles(X), "??")
                fnameposstart = InStrRev(profiles(X), g_sTaskFileSep, fnameposend - 1)
                foldername = Mid(profiles(X), fnameposstart + 1, fnameposend - fnameposstart - 1)
                If (Len(foldername) > 1) And (Mid(foldername, Len(foldername), 1) = "/") Then
                    foldernameCorrected = foldername
                    updated = True
                    Dim foldernameToRemoveSlash As String
                    foldernameToRemoveSlash = Mid(foldernameCorrected, 1, Len(foldernameCorrected) - 1)
                    ' Replace with a start position returns only the text from fnameposstart on,
                    ' so the prefix is put back in front; for the example this gives "a?b" &
                    ' "?dir??x".
                    profiles(X) = Mid(profiles(X), 1, fnameposstart - 1) + Replace(profiles(X), foldernameCorrected, foldernameToRemoveSlash, fnameposstart, 1)
                End If

                ' Records end with "?", so UBound equals the field count. Str gives non-negative
                ' numbers a leading space, so each default is " 0".
                profiledata = profiles(X).Split(CChar("?"))
                If UBound(profiledata) <> 38 Then
                    If UBound(profiledata) = 35 Then
                        profiles(X) = profiles(X) & Str(0) & "?" & Str(0) & "?" & Str(0) & "?"
                        updated = True
                    ElseIf UBound(profiledata) = 37 Then
                        profiles(X) = profiles(X) & Str(0) & "?"
                        updated = True
                    End If
                End If
                ' Uses the unpadded split; field 18 not numerically 1 forces a rewrite because the
                ' last rebuild sets it to "1".
                If profiledata(O_UPLOAD_AND_DELETE) <> 1 Then
                    updated = True
                End If
                profiledata = profiles(X).Split(CChar("?"))
                ' These edits do not set updated themselves; the UBound check after the rebuild
                ' does, since the record is still short of 40.
                If UBound(profiledata) <> 40 Then
                    profiledata(26) = 1
                    If profiledata(22) = O_DELETE_LOCAL_WITH_CONF Then profiledata(22) = O_DELETE_LOCAL_WITHOUT_CONF
                    If profiledata(22) = O_UPLOAD_WITH_CONF Then profiledata(22) = O_UPLOAD_WITHOUT_CONF

                    If profiledata(23) = O_DELETE_REMOTE_WITH_CONF Then profiledata(23) = O_DELETE_REMOTE_WITHOUT_CONF
                    If profiledata(23) = O_DOWNLOAD_WITH_CONF Then profiledata(23) = O_DOWNLOAD_WITHOUT_CONF

                    profiledata(24) = O_DOWNLOAD_FOLDER_WITHOUT_CONF
                    profiledata(25) = O_UPLOAD_FOLDER_WITHOUT_CONF


                    If profiledata(32) = O_DELETE_LOCAL_WITH_CONF Then profiledata(32) = O_DELETE_LOCAL_WITHOUT_CONF
                    If profiledata(32) = O_UPLOAD_WITH_CONF Then profiledata(32) = O_UPLOAD_WITHOUT_CONF

                    If profiledata(33) = O_DELETE_REMOTE_WITH_CONF Then profiledata(33) = O_DELETE_REMOTE_WITHOUT_CONF
                    If profiledata(33) = O_DOWNLOAD_WITH_CONF Then profiledata(33) = O_DOWNLOAD_WITHOUT_CONF

                    If profiledata(35) = O_DELETE_LOCAL_WITH_CONF Then profiledata(35) = O_DELETE_LOCAL_WITHOUT_CONF
                    If profiledata(35) = O_UPLOAD_WITH_CONF Then profiledata(35) = O_UPLOAD_WITHOUT_CONF

                    If profiledata(36) = O_DELETE_REMOTE_WITH_CONF Then profiledata(36) = O_DELETE_REMOTE_WITHOUT_CONF
                    If profiledata(36) = O_DOWNLOAD_WITH_CONF Then profiledata(36) = O_DOWNLOAD_WITHOUT_CONF

                End If
                profiles(X) = ""
                ' Drops the empty last element and restores the trailing "?"; a record not ending
                ' in "?" would lose its last field.
                For cnt = 0 To UBound(profiledata) - 1

                    profiles(X) = profiles(X) & profiledata(cnt).ToString & "?"

                Next cnt
                profiledata = profiles(X).Split(CChar("?"))
                ' Example: a UBound 38 record whose field 34 is " 1" gains " 1?-1?" and reaches
                ' 40.
                If UBound(profiledata) <> 40 Then
                    updated = True
                    If profiledata(34) = 1 Then
                        profiles(X) = profiles(X) & Str(1) & "?" & Str(-1) & "?"
                    Else
                        profiles(X) = profiles(X) & Str(-1) & "?" & Str(-1) & "?"
                    End If

                End If
                profiledata = profiles(X).Split(CChar("?"))
                profiles(X) = ""
                For cnt = 0 To UBound(profiledata) - 1

                    If cnt = O_UPLOAD_AND_DELETE Then
                        profiles(X) = profiles(X) & "1" & "?"
                    Else
                        profiles(X) = profiles(X) & profiledata(cnt).ToString & "?"
                    End If
                Next cnt
            Next

            ' Closed first so the StreamWriter can reopen the same path, which it truncates.
            objFSORead.Close()
            If updated = True Then
                objFSOWrite = New StreamWriter(filename)

                For X = 0 To Index - 1
                    objFSOWrite.WriteLine(modEncryptDecrypt.CryptString(profiles(X), True))
                Next X
                objFSOWrite.Close()
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Every record whose UBound is not 37 gains two " 0" fields, so 35 becomes 37 but 38 would
    ''' become 40.
    ''' </summary>
    Public Function updateprofileactionrule(ByVal filename As String)
        Dim Index As Integer
        Dim X As Short
        Dim objFSORead As StreamReader
        Dim profiles() As String
        Dim profiledata() As String
        Dim objFSOWrite As streamwriter
        Try
            objFSORead = New StreamReader(filename)

            ReDim Preserve profiles(1)

            'profiles(0) is the number of tasks scheduled.
            Index = 1
            profiles(0) = modEncryptDecrypt.CryptString(objFSORead.ReadLine, False)
            While objFSORead.Peek() <> -1

                ReDim Preserve profiles(Index + 1)
                Index = Index + 1
                profiles(Index - 1) = modEncryptDecrypt.CryptString(objFSORead.ReadLine, False)
            End While
            For X = 1 To Index - 1
                profiledata = profiles(X).Split(CChar("?"))
                If UBound(profiledata) <> 37 Then
                    profiles(X) = profiles(X) & Str(0) & "?" & Str(0) & "?"
                End If
            Next
            objFSORead.Close()
            objFSOWrite = New StreamWriter(filename)
            For X = 0 To Index - 1
                objFSOWrite.WriteLine(modEncryptDecrypt.CryptString(profiles(X), True))
            Next X
            objFSOWrite.Close()
        Catch ex As Exception

        End Try
    End Function
End Class
