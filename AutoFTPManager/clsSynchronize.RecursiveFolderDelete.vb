Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Collections
Imports System.Timers
Imports AutoFTPManager.AFMProfileFunctions
Namespace AutoFTPManager
Partial Public Class clsSynchronize
    'm_szLocalRootFolder and m_szRemoteRootFolder are used to keep the information
    'of the directory on which user has clicked for synchronizing. The subroutines
    'in this file use these 2 properties accordingly, for reading and writing the local
    'and remote folders.

    'This subroutine is invoked from the syncnewfolder() routine if any folders are
    'deleted in the local or remote environments. The local and remote
    'environments are checked if the parent folder is empty. If true, the
    'parentfolder is also deleted. This is again recursively called for the parent
    'folder's parent folder. The process stops when the parent folder is not empty.


    'If deleted from remote folder, delete from local folder also.
    'This subroutine deletes all the non-existent FOLDERS(no files) from the REMOTE SYSTEM.
    'Files are deleted, not here but in the subroutine DeleteFilesFromRemote routine.

    Private Function RecursiveDeleteRemote(ByVal szFolderName As String)

        'IgnoreList must contain the remote items and not the local items to do this process

        Try
            'IMPORTANT!!:This subroutine deletes all the FOLDERS and sub-FOLDERS
            'recursively only when the containing sub-folders do not contain any files.
            'The subroutine does not delete files. Files are deleted by the subroutine
            'Deletefilesfromremote
            'If RecursiveDeleteRemote is called from the MenuItem_Click event, we pass on the local
            'path. That is given to us by the user. We need corresponding remote path to process further.

            If String.Compare(szFolderName.ToLower(), m_szRemoteRootFolder.ToLower) = 0 Then
                ' Reaching the remote root ends the climb. The comparison ignores case.
                Exit Function
            End If

            Dim objProfile As modProfile.udtProfileRec
            ' Reconnects from the stored profile when the session has dropped, since the listing
            ' and removal below need a live connection.
            If Not objFTP.IsConnected Then
                objProfile = modProfile.ProfileRead(szProfile)
                ConnectToFTPServer(objProfile)
            End If

            'IMPORTANT :szFolderName always contains the REMOTE PATH for this procedure
            'and any modifications in the szFolder name must be reflected only in the remote environment
            Try
                ' Parent path is everything before the last "/", so "/site/a/b" gives "/site/a". A
                ' name with no "/" makes Substring throw, and the outer Catch ends the call with
                ' no action.
                Dim szparentFolder As String = szFolderName.Substring(0, szFolderName.LastIndexOf("/"))
                ' The climb stops once the parent leaves the remote root, has the root's length
                ' (the root itself is never removed), or was already handled in this run.
                If ((szparentFolder.IndexOf(m_szRemoteRootFolder) >= 0) And (szparentFolder.Length <> m_szRemoteRootFolder.Length)) And (Not szProcessedFolder.Contains(szparentFolder)) Then

                    'Check if the remote folder is present. If no,call the routine
                    objFTP.FTPChangeDirectory(szparentFolder)
                    objDir = objFTP.GetDirectoryListing("")
                    'Bug fix in the process to exit early if it is root
                    If (objDir.Count = 0) Or (objDir.Count = 2) Then
                        If objDir.Count = 2 Then
                            If objDir.Item(0) Is Nothing Then
                                If (objDir.Item(1).m_bDirectory And ((objDir.Item(1).m_sFileName = ".") Or (objDir.Item(1).m_sFileName = ".."))) _
                                   And (objDir.Item(2).m_bDirectory And ((objDir.Item(2).m_sFileName = ".") Or (objDir.Item(2).m_sFileName = ".."))) Then
                                    'To handle root folders
                                    Try
                                        ' The folder is recorded before RemoveFTPDirectory, and
                                        ' again in the Catch, so a failed removal is not tried
                                        ' again in later calls.
                                        szProcessedFolder.Add(szparentFolder)
                                        objFTP.RemoveFTPDirectory(szparentFolder)
                                        ' Each call handles one level. The next call tests the
                                        ' parent of the folder just removed.
                                        RecursiveDeleteRemote(szparentFolder)
                                    Catch exFTP As FtpException
                                        szProcessedFolder.Add(szparentFolder)
                                        Exit Function
                                    End Try
                                End If
                            End If
                        ElseIf objDir.Count = 0 Then
                            Try
                                If objDir.Item(0) Is Nothing Then
                                    szProcessedFolder.Add(szparentFolder)
                                    objFTP.RemoveFTPDirectory(szparentFolder)
                                    RecursiveDeleteRemote(szparentFolder)
                                End If
                            Catch exFTP As FtpException
                                szProcessedFolder.Add(szparentFolder)
                                Exit Function
                            End Try
                        End If
                    End If
                Else
                    Exit Function
                End If
            Catch exFTP As FtpException
                Exit Function
            End Try
        Catch ex As Exception
        End Try
        Exit Function

    End Function
    'This subroutine is invoked from the syncnewfolder() routine if any folders are
    'deleted in the local or remote environments. The local and remote
    'environments are checked if the parent folder is empty. If true, the
    'parentfolder is also deleted. This is again recursively called for the parent
    'folder's parent folder. The process stops when the parent folder is not empty.
    'This subroutine deletes all non-existent FOLDERS from the LOCAL SYSTEM.
    Private Function RecursiveDeleteLocal(ByVal szFolderName As String)
        'szFolderName may contain the LOCAL FOLDER PATH for this document(call from MenuItem_CLick() event),
        ' or may contain the REMOTE FOLDER PATH

        Dim szParentFolder As String
        Dim objDirInfoLocal As DirectoryInfo
        ' IgnoreList must contain the list of local items only to do this process
        If String.Compare(szFolderName.ToLower(), m_szLocalRootFolder.ToLower) = 0 Then
            ' Reaching the local root ends the climb. The comparison ignores case.
            Exit Function
        End If
        ' A path without "\" has no parent to climb to. This also keeps the Substring below from
        ' getting an index of -1.
        If szFolderName.IndexOf("\") < 0 Then
            Exit Function
        End If
        'Below try block is to handle all kinds of unexpected errors.
        Try

            szParentFolder = szFolderName.Substring(0, szFolderName.LastIndexOf("\"))
            'Below if loop is to handle condition when parentfolder is same as the
            'rootfolder parameter.This is to avoid deleting the root folder.The
            'szLocalProcessedFolder always contains the szParentFolder value and hence need not be checked seperately
            If ((szParentFolder.IndexOf(m_szLocalRootFolder) >= 0) And (szParentFolder.Length <> m_szLocalRootFolder.Length)) And (Not szLocalProcessedFolder.Contains(szParentFolder)) Then
                ' Only UnauthorizedAccessException is caught. DirectoryNotFoundException or
                ' another IOException reaches the caller.
                objDirInfoLocal = New DirectoryInfo(szParentFolder)
                ' Deletes only a folder with no subfolders and no files, so files are never
                ' removed here.
                If ((objDirInfoLocal.GetDirectories("*").Length = 0) And (objDirInfoLocal.GetFiles("*").Length = 0)) Then
                    Directory.Delete(szParentFolder)
                    ' Unlike the remote climb, the folder is recorded only after the delete
                    ' succeeds.
                    szLocalProcessedFolder.Add(szParentFolder)
                    RecursiveDeleteLocal(szParentFolder)
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If
        Catch ex2 As UnauthorizedAccessException
        End Try
        Exit Function
     
    End Function
    
End Class
End Namespace
