Namespace AutoFTPManager
''' <summary>
''' Operation of a scheduled task, the value that cThreading keeps in udtThreadInfo.m_iOperation
''' and that the task file holds as the operation field: 1 transfer (synchronize), 2 backup, 3
''' cleanup. DOWNLOADINSTALL and DOWNLOAD_ONLY are asked for by clsSynchThreading.stopSynchronization;
''' no task of this program carries them.
''' </summary>
Public Enum Schedule_Operation
    SYNCHRONIZEOPERATION = 1
    BACKUPOPERATION = 2
    CLEANUPOPERATION = 3
    DOWNLOADINSTALL = 4
    DOWNLOAD_ONLY = 5
End Enum
End Namespace
