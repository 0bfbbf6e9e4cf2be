Namespace AutoFTPManager
''' <summary>
''' Shared codes for connection types, transfer settings, errors, priorities and operation kinds.
''' </summary>
Public Module modFTPDecl

    'FTP Connectivity Types
    Public Enum FTPConnectionTypes As Short
        SOCKTYPE_NOSOCK = 0
        SOCKTYPE_DIALUP = 1
        SOCKTYPE_SOCK4 = 2
        SOCKTYPE_SOCK4A = 3
        SOCKTYPE_SOCK5 = 4
        SOCKTYPE_FIREWALL = 5
    End Enum

    'FTP Transfer Types
    Public Enum FTPTransferType As Short
        ''' <summary>
        ''' Image is binary transfer. ASCII is text transfer, in which the server and client may
        ''' convert line endings.
        ''' </summary>
        TRANSFER_IMAGE = 0
        TRANSFER_ASCII = 1
        ''' <summary>
        ''' No type asked for: the transfer is made as image.
        ''' </summary>
        FTP_TRANSFER_TYPE_UNKNOWN = TRANSFER_IMAGE
    End Enum

    'FTP Transfer Modes
    Public Enum FTPTransferModes As Short
        ''' <summary>
        ''' Numbering starts at 1, so 0 is not a member of this enum.
        ''' </summary>
        FTP_TRANSFER_BLOCK = 1
        FTP_TRANSFER_STREAM = 2
        FTP_TRANSFER_COMPRESSED = 3
    End Enum

    'FTP return errors
    Public Enum FTPErrors As Long
        'General errors.
        E_UNKNOWN_ERROR = &H8004045A                   'Unknown Error.
        'Dialup or Socket errors.
        SOCK_E4_1 = &H8004045B                         'SOCK4 error 1.
        ''' <summary>
        ''' This applies to every code in this enum: a hex literal without a type suffix is a 32-bit
        ''' Integer. The Long members therefore hold negative values with the same bits as the
        ''' 32-bit code. Codes go up by one from the unknown error.
        ''' </summary>
        SOCK_E4_2 = &H8004045C                         'SOCK4 error 2.
        SOCK_E4_3 = &H8004045D                         'SOCK4 error 3.

        SOCK_E5_1 = &H8004045E
        SOCK_E5_2 = &H8004045F
        SOCK_E5_3 = &H80040460
        SOCK_E5_4 = &H80040461
        SOCK_E5_5 = &H80040462
        SOCK_E5_6 = &H80040463
        SOCK_E5_7 = &H80040464
        SOCK_E5_8 = &H80040465
        SOCK_E_UNKNOWN_RETURN_CODE = &H80040466        'Unknown Return Code.
        SOCK_E5_AF = &H80040467
        'FTP errors
        E_INVALID_ID_OR_PASSWORD = &H80040468          'Invalid ID or password.
        E_REMOTE_FILE_NOT_FOUND = &H80040469           'Remote file was not found.
        E_FILE_NOT_FOUND = &H8004046A                  'Local file was not found.
        E_INVALID_COMMAND_DURING_TRANSFER = &H8004046B 'Invalid command during transfer.
        E_TIME_OUT = &H8004046C                        'Time out.
        E_TRANSFER_TIME_OUT = &H8004046D               'Time out during data transfer.
        E_INVALID_HOST_NAME = &H8004046E               'Invalid Host name.
        E_SAME_FILE_SIZE = &H8004046F                  'Same file size.
        E_PERMISSION_DENIED = &H80040470               'Permission Denied.
        'Critical Errors
        E_CONTROL_CONNECTION_CLOSED = &H80040471       'Control connection closed, serious network error.
        E_DATA_CONNECTION_CLOSED = &H80040472          'Data Connection closed, serious network error.
        'Nonctitical Errors
        E_PERMISSION_CHANGE_DENIED = &H80040473        'Permission could not be changed.
        E_COMMAND_NOT_SUPPORTED = &H80040474           'Command not Supported.
        E_DIR_CREATION_FAILED = &H80040475             'Directory creation failed.
        E_COULD_NOT_GETFILESIZE = &H80040476           'Could not get file size.
        E_QUOTA_EXCEEDED = &H80040477                  'Quota exceeded.
        E_RAS_COULD_NOT_CONNECT = &H80040478           'RAS could not connect
        E_STATIC_CONNECTION_SLOW = &H80040479          'No buffer space for the socket, connection slow.
        'The SOCK4 replies 91 to 93 and the SOCK5 replies 1 to 8, under their names.
        SOCK_E4_REJ = SOCK_E4_1                        'Request rejected or failed.
        SOCK_E4_FAILCONTACT = SOCK_E4_2                'Proxy could not reach identd on the client.
        SOCK_E4_AUTHERR = SOCK_E4_3                    'identd reports another user id.
        SOCK_E5_GEN_FAIL = SOCK_E5_1                   'General SOCKS server failure.
        SOCK_E5_NOT_PERTD = SOCK_E5_2                  'Connection not allowed by ruleset.
        SOCK_E5_NET_UNRCH = SOCK_E5_3                  'Network unreachable.
        SOCK_E5_HOST_UNRCH = SOCK_E5_4                 'Host unreachable.
        SOCK_E5_CONN_REF = SOCK_E5_5                   'Connection refused.
        SOCK_E5_TTL_EXP = SOCK_E5_6                    'TTL expired.
        SOCK_E5_CMD_NOSPRTD = SOCK_E5_7                'Command not supported.
        SOCK_E5_ADDR_NOSPRTD = SOCK_E5_8               'Address type not supported.
        'Base of the codes made from a server reply: the reply number is added to it.
        SOCK_E_GENERIC = &H80040200
    End Enum

    'Reply codes (byte 1) of a SOCK4 proxy
    Public Enum SocketReplyCodes As Byte
        SOCK4_REPLY_REJ = 91
        SOCK4_REPLY_FAILCONTACT = 92
        SOCK4_REPLY_AUTHERR = 93
    End Enum

    'Authentication methods of a SOCK5 proxy
    Public Enum ClientAuthenticationType As Byte
        SOCK5_NO_AUTH = 0
    End Enum
    'FTP Transfer priorities
    Public Enum TransferPriorities As Short
        PRIORITY_LOW = 0
        PRIORITY_NORMAL = 1
        PRIORITY_HIGH = 2
    End Enum

    ''' <summary>
    ''' RemoveBackupFromActivatedProfile compares a thread's m_iOperation with OPER_BACKUP.
    ''' </summary>
    Public Enum Operations As Short
        OPER_NO = 0
        OPER_SYN = 1
        OPER_BACKUP = 2
        OPER_CLEANUP = 3
        OPER_RESTORE = 4
        OPER_FILESPREVIEW = 5
        OPER_FILESCOMPARE = 6

    End Enum

    'Cache Constants
    Public Const NO_CACHE = 0
    Public Const USE_CACHE = 1

    ''' <summary>
    ''' Actions 1 to 16 come in pairs. The odd value acts without confirmation and the next even
    ''' value asks first.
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
    Public Const O_DOWNLOAD_FOLDER_WITHOUT_CONF As Integer = 11
    Public Const O_DOWNLOAD_FOLDER_WITH_CONF As Integer = 12
    Public Const O_DELETE_LOCAL_FOLDER_WITHOUT_CONF As Integer = 13
    Public Const O_DELETE_LOCAL_FOLDER_WITH_CONF As Integer = 14
    Public Const O_UPLOAD_FOLDER_WITHOUT_CONF As Integer = 15
    Public Const O_UPLOAD_FOLDER_WITH_CONF As Integer = 16

    ''' <summary>
    ''' These two have no confirmation variant.
    ''' </summary>
    Public Const O_DOWNLOAD_AND_DELETE As Integer = 17
    Public Const O_UPLOAD_AND_DELETE As Integer = 18
End Module
End Namespace
