#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports Statements "

#Region " Imports Statements "

Imports System
Imports vb = Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32


Imports acrs = IxsaZo.modRegDecl
Imports ac = IxsaZo.IxsaZo
Imports IxsaZo
Imports System.Reflection
Imports System.Runtime.InteropServices

#End Region

#End Region

#Region "Changes Information"
#Region "Changes on 29th September 2006"

'-Added namespace AutoFTPManager as the module modSynchAborted.vb 
'is added and modStrManip.vb namespace is changed .

#End Region
#End Region

Namespace AutoFTPManager
    ''' <summary>
    ''' Stores, reads and deletes the information about the files whose upload/download
    ''' was aborted for a profile of Auto FTP Manager.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Module modSynchAborted
        ''
        ''prE: szProfileName must be a valid profile with a COMPLETE file name (no wildcards)
        ''postE: one or both SynchAbortedFile will be created inside SynchFile directory
        ''containing the aborted file name
        Public Function modFnwriteAbortedFilesInfo(ByVal szProfileName As String, _
                                                   ByVal szUploadFileAborted As String, _
                                                   ByVal szDownloadFileAborted As String)
            'delete old info (if any)
            modFndeleteAbortedFilesInfo(szProfileName)

            'write new aborted files info
            Dim swTmp As StreamWriter
            'upload file aborted
            If (Not (szUploadFileAborted Is Nothing)) And (Not (szUploadFileAborted = "")) Then
                ' Old info was deleted first, so a direction not passed this time leaves no stale
                ' file behind. Slashes are stripped so the name stays a file inside SynchFile,
                ' e.g. "a/b\c" becomes "abc". The SynchFile folder must already exist, since
                ' StreamWriter does not create directories.
                swTmp = New StreamWriter(Application.StartupPath & "\SynchFile\" & _
                            szProfileName.Replace("\", "").Replace("/", "") & ".UFAorted")
                ' Only the first line is read back, so the file name must fit on one line.
                swTmp.WriteLine(szUploadFileAborted)

                swTmp.Close()
            End If

            'download file aborted
            If (Not (szDownloadFileAborted Is Nothing)) And (Not (szDownloadFileAborted = "")) Then
                ' Same naming as the upload file, with the ".DFAorted" extension.
                swTmp = New StreamWriter(Application.StartupPath & "\SynchFile\" & _
                            szProfileName.Replace("\", "").Replace("/", "") & ".DFAorted")
                swTmp.WriteLine(szDownloadFileAborted)

                swTmp.Close()
            End If
        End Function

        ''
        ''prE: szProfileName must be a valid profile with a COMPLETE file name (no wildcards)
        ''postE: if ABORTED FILE INFO were created for the profile, the name of the aborted
        ''upload and download file is returned in szUploadFileAborted and szDownloadFileAborted, respectively
        ''otherwise "" is returned for both
        Public Function modFngetPreviouslyAbortedFiles(ByVal szProfileName As String, _
                       ByRef szUploadFileAborted As String, ByRef szDownloadFileAborted As String)

            ' Stripped exactly as the writer does, or the files it wrote would not be found.
            szProfileName = szProfileName.Replace("\", "").Replace("/", "")

            Dim strTmp As String

            'check for upload aborted file info
            If File.Exists(Application.StartupPath & "\SynchFile\" & _
                     szProfileName & ".UFAorted") = True Then
                'get aborted info (from file) - do upload
                Dim srTmp As StreamReader = New StreamReader(Application.StartupPath & "\SynchFile\" & _
                                                             szProfileName & ".UFAorted")
                ' ReadLine returns Nothing for an empty file, so the caller can get Nothing rather
                ' than "".
                szUploadFileAborted = srTmp.ReadLine()

                srTmp.Close()
            Else
                'no aborted upload info
                szUploadFileAborted = ""
            End If

            'check for download aborted file info
            If File.Exists(Application.StartupPath & "\SynchFile\" & _
                     szProfileName & ".DFAorted") = True Then
                'get aborted info (from file) - do download
                Dim srTmp As StreamReader = New StreamReader(Application.StartupPath & "\SynchFile\" & _
                                                             szProfileName & ".DFAorted")
                szDownloadFileAborted = srTmp.ReadLine()

                srTmp.Close()
            Else
                'no aborted download info
                szDownloadFileAborted = ""

            End If

        End Function

        '' Deletes Aborted Files Info from SynchFile directory
        Public Function modFndeleteAbortedFilesInfo(ByVal szProfileName As String)

            ' Must match the writer's stripping, e.g. "a/b" maps to the file "ab.UFAorted".
            szProfileName = szProfileName.Replace("\", "").Replace("/", "")

            ' Each file is checked on its own, so a profile with only one aborted direction is
            ' still cleared.
            If File.Exists(Application.StartupPath & "\SynchFile\" & _
                             szProfileName & ".UFAorted") = True Then
                File.Delete(Application.StartupPath & "\SynchFile\" & _
                             szProfileName & ".UFAorted")
            End If


            If File.Exists(Application.StartupPath & "\SynchFile\" & _
                                            szProfileName & ".DFAorted") = True Then
                File.Delete(Application.StartupPath & "\SynchFile\" & _
                         szProfileName & ".DFAorted")
            End If

        End Function

    End Module
End Namespace
