' Gives each message that the program can show a fixed number, grouped by the part of the program
' that raises it. The values 1 to 207 each belong to exactly one member, and 1701 is the only
' value above them, so the next free value is 208. The groups are not in value order, because
' several members fill gaps left in other groups.
Namespace AFM_Message
''' <summary>
''' Every message that the program shows through cAFM_Msg_Manager. Some callers pass the number
''' instead of the name (2, 32, 87, 88, 89, 96, 97, 102, 120, 125, 126, 127, 129, 134, 143), so
''' every member has a fixed value. The texts, buttons and icons are in cAFM_Msg_Manager.
''' </summary>
Public Enum AFM_Messages
    ' Profiles: new profile wizard and profile properties
    AlertEnterProfileDesc = 1
    ''' <summary>
    ''' Value 2 is skipped here because ERROR_CONNECTING_SERVER in the remote-side group holds it.
    ''' </summary>
    AlertProfileExists = 3
    AlertEnterHostName = 4
    AlertEnterUsername = 5
    AlertEnterPassword = 6
    AlertSetPortDefault = 7
    AlertEnterFolderPath = 8
    EnterRemoteFolderPath = 9
    IndHostName = 10
    IndUserName = 11
    IndPassword = 12
    IndServerPort = 13
    AFM_Profile_FTPServer_Required = 14
    AFM_Profile_Username_Required = 15
    AFM_Profile_Password_Required = 16
    AFM_Profile_PortEmpty_DoYou = 17
    AFM_Warning_Connectionerror = 18
    iMsgDelete_Profile_War = 19
    iMsgRunning_Task_Delete_Profile_War = 20
    iMsgProfileDesc = 21
    iMsgDupProd = 22
    iMsgHostName = 23
    iMsgUserName = 24
    iMsgPassword = 25
    iMsgServerPort = 26
    iMsgLocalFolder = 27
    iMsgRemoteOrder = 28
    MsgNote_HostNameForBrowse = 29
    MsgNote_UsernameForBrowse = 30
    MsgNote_PasswordForBrowse = 31
    ''' <summary>
    ''' Value 32 is skipped here because NO_SECURITY_PERMISSION in the main window group holds it.
    ''' </summary>
    MsgNote_PortNumber = 33

    ' Quick connect
    QC_EMPTY_HOSTNAME = 34
    QC_EMPTY_USERID = 35
    QC_EMPTY_PASSWORD = 36
    QC_EMPTY_PORT = 37

    ' Main window: profiles, tabs and operations
    AFM_NOPROFILESELECTION = 38
    PROFILE_BROWSING_LOG = 39
    IDS_NO_PROFILE = 40
    AFM_CONVERTQUICKCONNECT = 41
    AP_NOT_TO_DEL_PROFILE_NODE = 42
    CANT_SHOW_ERR_LOG_FOR_NULL_PROF = 43
    PROFILE_SELECT_AUTO_TRANSFER = 44
    PROFILE_CREATE_AUTO_TRANSFER_PROMPT = 45
    AFM_NOPROFILE = 46
    CREATE_PROFILE_BEFORE_SCHEDULING = 47
    FM_PROFILE_CREATE_AUTO_TRANSFER_PROMPT = 48
    SELECT_LIST_PROFILE_FOR_FILE_MANAGER = 49
    PROFILE_CREATE_QUICK_CONNECT_PROMPT = 50
    QCK_SELECT_LIST_PROFILE_FOR_FILE_MANAGER = 51
    AFM_LIMITEDPROFILELOGO = 52
    AFM_DEMOVERSIONMAXPROFILELIMIT = 53
    FILE_LIMIT_REACHED = 54
    UNREG_MAX_LIMIT_EXTEND = 55
    msgWarnLimitExceeded = 56
    AFM_DEMOVERSIONSCHEDULING = 57
    ANOTHER_SYNCH_IS_RUNNING = 58
    AFMPROFILEIGNORED = 59
    msgQueuedChangeTabs = 60
    FM_CANNOT_BE_STARTED = 61
    SYNCH_CURRENTLY_ACTIVE = 62
    IDS_ACTION_DISABLED_AS_CONFLICT = 63
    AP_CANT_DEL_PROF_ACT_BY_USER = 64
    AP_PROF_OPEN_IN_TABCONTROL = 65
    AP_CONFIRM_DELETE_PROFILE = 66
    PROFILE_OPERATION_IN_PROGRESS_PREVIEW = 67
    AFM_PROFILEISOPEN = 68
    msgClosePrevTab = 69
    MI_FILE_MANAGER_ALIVE = 70
    PROFILE_IN_SYNCH_MODE_CLOSE = 71
    PROFILE_IN_FILEMANAGER_MODE_CLOSE = 72
    ASK_FILE_MANAGER_PROPERTIES_MODIFIED = 73
    PREVIEW_IS_GOING_ON_STILL_CLOSE_THIS_FM = 74
    PROFILE_BROWSING_LOG_SAVE = 75
    AP_CONFIRM_DELETE_OPEN_SYNCH_LOG = 76
    msgClearQueuedSynchronization = 77
    INT_CLEANUP_IS_RUNNING = 78
    MI_EXPLICIT_PROFILE = 79
    MI_ALREADY_ACTIVATED = 80
    MI_ALREADY_SELECTED = 81
    MI_CLEANUP_STARTED = 82
    IDS_ERR_INVALID_LOGON = 83
    DELETE_ALL_ERRORLOG = 84
    Err_LogFileNotExist = 85
    Err_NoErrorLogToShow = 86
    ''' <summary>
    ''' This value sits outside its group's run. Visual Basic accepts two enum members with the same
    ''' value without any error, so the compiler will not report a new member that reuses a value
    ''' taken elsewhere in the list.
    ''' </summary>
    NO_SECURITY_PERMISSION = 32
    ''' <summary>
    ''' Values 87 to 89 are skipped here because BACKUP_CANCEL_CONFIRM, RESTORE_CANCEL_CONFIRM and
    ''' ask_To_stop_preview hold them.
    ''' </summary>
    NOT_WRITE_PERMISSION_ALERT = 90
    DLL_NOT_FOUND = 91

    ' Schedule
    CANT_DELETE_PARENT = 92
    IMPROPER_SOURCE_DESTINATION = 93
    MODSC_NOTASKSELECTED = 94
    MODSC_CANNOTMODIFY = 95
    ''' <summary>
    ''' Values 96 and 97 are skipped here because MSG_DIR_NOT_EXIST and COMPARE_FAILED hold them.
    ''' </summary>
    MODSC_CANNOTMODIFY_ENABLED = 98
    DELSC_NOTASKSELECTED = 99
    DELSC_CANNOTDELETE = 100
    DELSC_CONFIRM = 101
    ''' <summary>
    ''' Value 102 is skipped here because DOWNLOAD_FAILED in the remote-side group holds it.
    ''' </summary>
    DELSC_ALL = 103
    REG_TRYREG_OPERATION = 104

    ' Synchronization and its threads
    ask_To_Cancel_Synchronization = 105
    ask_To_stop_preview = 89
    ask_To_Stop_Scheduled_Download_and_Install = 106
    ask_To_Stop_Scheduled_Download_Only = 107
    Addl_Message__Synchronization_has_Stopped = 108
    Addl_Message__Synchronization_is_already_stopped = 109
    COMPARE_FAILED = 97
    COMPARE_LIMIT_REACHED = 129
    perm = 110
    FileDeleteFromLocal = 111

    ' File Manager: local side
    Message_FileNotSelected = 112
    Message_CantUpload = 113
    Message_TransferAlreadyInProgress = 114
    Message_NoSufficientFileLevelPermissions = 115
    Message_CantDeleteFromMycomputer = 116
    Message_DeletePromtMessage = 117
    Message_DeleteSelect = 118
    Message_InvalidFilter = 119
    ''' <summary>
    ''' Value 120 is skipped here because IDS_CANNOT_READ_DIRECTORY_OR_FILE further down this group
    ''' holds it.
    ''' </summary>
    kInvalidName = 121
    kNoCreationInMyComputer = 122
    kNoRenameInMyComputer = 123
    kDirExists = 124
    ''' <summary>
    ''' Values 125 to 127 are skipped here because FILE_NOT_SELECTED, FILE_OPEN_IN_PROGRESS and
    ''' FILE_NOT_OPENED_WITH hold them.
    ''' </summary>
    kNameForFile = 128
    eWait_FileOperation_inProgress = 130
    IDS_CANNOTRENAME = 131
    eInvalidDragDrop_FromExplorerDisplay = 132
    eInvalidDragDrop_DriveNotAllowed = 133
    errCopyMoveUnderway = 135
    errNoCopyDrives = 136
    errLocalCurrentFolderCantbe_myComputer = 137
    errLocalCopyWithNoFile = 138
    errRestoreFromDBFail = 139
    errError_ViewErrorLog = 134
    ERROR_LOCAL_FILESYSTEM = 140
    IDS_CANNOT_READ_DIRECTORY_OR_FILE = 120
    ''' <summary>
    ''' This is the only value outside the run from 1 to 207.
    ''' </summary>
    m_1701_PermissionsMissingForDirectory_s = 1701
    MSG_DIR_NOT_EXIST = 96
    MSG_SELECT_CONTENT_AT_LEAST = 141
    FILE_NOT_OPENED_WITH = 127
    MSG_UNABLETO_DELETE_FILE = 142
    FILE_UNABLE_TOBE_DELETED = 143

    ' File Manager: remote side and transfers
    FILE_NOT_SELECTED = 125
    FILE_OPEN_IN_PROGRESS = 126
    MSG_NOSELECTED = 144
    MSG_DOWNLOAD_NOTALLOWED = 145
    MSG_CANNOT_DOWNLOAD_DIR_LOCAL = 146
    MSG_TRANSFERISON = 147
    MSG_DATATRANS_WAIT = 148
    MSG_CLOSE_PREVIOUS_FILE_OPERATION = 149
    MSG_DELLBL = 150
    MSG_NOFILESFORDEL = 151
    MSG_NOSELECTED_FORDEL = 152
    MSG_NO_PREVIEW_FOUND = 153
    ''' <summary>
    ''' Value 154 is skipped here because msg_154_Remote_Folder_No_Selected_Err in the remote folder
    ''' browser group holds it.
    ''' </summary>
    MSG_DATA_TRANSFER_ERRORS_DUCCUR = 155
    ERROR_OPERATION_DIRECTLY = 156
    msg_OVERWRITE_COMPLETE_Upload = 159
    MSG_REMEXCP = 160
    REMOTE_FOLDER_NOT_FOUND_MSG = 161
    _MsgCouldNotCreateFolder = 162
    _MsgCouldNotRenameFileDir = 163
    _MsgErrorWhileConnecting = 164
    ERROR_CONNECTING_SERVER = 2
    FTP_N_CONNECTED_MSG = 165
    DOWNLOAD_FAILED = 102
    excp_msg_FTP = 166
    amiNoFilesMatchCriteria = 167
    amiChangefilepreference = 168

    ' File associations
    MSG_CHOOSE_FILEASSOC = 169
    MSG_CHOOSE_FILEASSOC_DEL = 170
    MSG_CONFIRM_DEL_FILE = 171
    AFM_ASSOC_NAME_EXISTS = 172
    AFM_ASSOC_NAME_BLANK = 173
    AFM_ASSOC_INVALID_EXTENSIONS = 174

    ' Remote folder browser
    msg_154_Remote_Folder_No_Selected_Err = 154
    msg_157_unable_to_Obtain_Remote_FolderListing = 157
    msg_158_cannot_connect_to_server = 158

    ' Ignore and include lists
    IDS_ITEM_ALREADY_EXISTS = 175
    IGNORE_EXISTING = 176
    IDS_FAILURE_IN_INTERACTION_WITH_PARENT_WINDOW = 177
    IDS_CANNOT_CONNECT_TO_FTP_SERVER = 178
    FTP_CANT_CONNECT = 179
    IDS_CANNOT_RETRIEVE_LIST_FROM_FTP_SERVER = 180
    FTP_CANT_GET_LIST = 181
    IDS_CANNOT_OPEN_LIST_FILE = 182
    LIST_EXT_FILE_ASSOCIAITON = 183
    DIR_READ_ERROR = 184

    ' Settings
    AFM_NO_DIALUP = 185
    AFM_INVALID_PROXY_NAME = 186
    AFM_INVALID_PROXY_PORT = 187
    AFM_INVALID_PROXY_USERNAME = 188
    AFM_INVALID_PROXY_PASSWORD = 189
    AFM_INVALID_KEEPALIVEINTERVAL = 190
    AFM_DATA_TRANSFER_TIMEOUT = 191
    AFM_LOGIN_COUNT = 192

    ' Registration
    msgSerialnointheirname = 193
    msgSerialnointhiskey = 194
    msgAFMinvalidkey = 195

    ' Backup and restoration
    SITE_BACKUP_COMPLETED = 196
    SITE_RESTORE_COMPLETED = 197
    BACKUP_CANCEL_CONFIRM = 87
    RESTORE_CANCEL_CONFIRM = 88
    AFM_CONNECT_FAILED = 198
    PSWD_BLANK = 199
    REMOTE_FOLDER_FAIL = 200
    NO_BACKUP = 201
    NO_RESTORE_DEST = 202
    BACKUP_NO_ITEMS_SELECTED = 203
    BACKUP_LABEL_BLANK = 204
    BACKUP_LABEL_EXISTS = 205

    ' Test connection from the profile properties
    TestConnectionFailedNeedHost = 206
    ''' <summary>
    ''' This is the highest value in the run from 1 to 207, so a new member can take 208 without
    ''' colliding with any existing value.
    ''' </summary>
    TestConnectionFailed = 207
End Enum
End Namespace
