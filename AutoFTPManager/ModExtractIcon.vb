' Supplies two icons, one from shell32.dll in the system folder and one for an empty file named
' "Auto FTP Manager.lnk" that it creates in the temp folder. Each function catches any exception
' and shows the error report form. It then ends without a Return, so the caller gets Nothing.
Imports System.IO
Imports System.Windows.Forms.Form
Imports System.Drawing
Imports System.Drawing.Icon
Imports Microsoft.Win32

Namespace AutoFTPManager
Module ModExtractIcon


    Function GetIconOfMyComputer() As Icon
        Try
            Dim hIconLarge As IntPtr, hIconSmall As IntPtr
            Dim Path As String
            Dim result As IntPtr
            Dim iconImage As Drawing.Icon
            ' GetFolderPath gives the system folder without a trailing separator, so the backslash
            ' is added before the file name.
            Path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
            Path = Path + "\shell32.dll"
            ' Asks for one icon from shell32.dll in the system folder. Only the handle in hIconLarge
            ' is wrapped. hIconSmall is not used.
            result = modIconFromReg.ExtractIconEx(Path, 15, hIconLarge, hIconSmall, 1)
            ' Icon.FromHandle does not take ownership of the native handle, so disposing this Icon
            ' does not free it.
            iconImage = Drawing.Icon.FromHandle(hIconLarge)
            Return iconImage
        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "ModExtractIcon"
                .SubroutineNameForBug = "GetIconOfMyComputer"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            ' Once the dialog closes, control falls off the end of the function and Nothing is
            ' returned.
            frmBug.ShowDialog()
        End Try
    End Function

    Function GetIconForLnkfile() As Icon
        Try
            Dim strPath As String
            strPath = System.IO.Path.GetTempPath
            ' Makes sure there is exactly one separator before the file name, whether or not
            ' GetTempPath ended with one.
            If Not strPath.EndsWith("\"c) Then
                strPath = strPath & "\"
            End If
            strPath = strPath + "Auto FTP Manager.lnk"
            If File.Exists(strPath) Then
                File.Delete(strPath)
            End If
            ' The file is created empty and closed at once, so only its path reaches getIcon. It
            ' stays in the temp folder afterwards.
            Dim swLinkFile As New StreamWriter(strPath)
            swLinkFile.Close()
            Dim iconImage As Drawing.Icon
            iconImage = modGetLocalIcon.getIcon(strPath)
            Return iconImage

        Catch ex As Exception
            Dim frmBug As New frmSendError
            With frmBug
                .FormNameForBug = "ModExtractIcon"
                .SubroutineNameForBug = "GetIconForLnkfile"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmBug.ShowDialog()
        End Try
    End Function

End Module
End Namespace
