Namespace AutoFTPManager
Module modConstants
    ''' <summary>
    ''' The leading backslash lets these be appended straight to a folder path.
    ''' </summary>
    Public Const LOGFOLDERNAME = "\ErrorLog"
    'Name of the folders used for storing logs and error logs.
    Public Const SYNCHFOLDER = "\SynchFile"
    'Name of the synch file that is created.
End Module
End Namespace
