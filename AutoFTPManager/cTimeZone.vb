Namespace AutoFTPManager
''' <summary>
''' Time zone types stored in a profile's m_iTimeZonetype (field 38), as frmtimeZoneSetting and the
''' profile forms write them: 1 detects the server's offset by uploading a file, 2 and 3 take the
''' offset set by hand (server earlier, server ahead). -1, no compensation, sets a zero offset.
''' </summary>
Public Enum TimeZonetype
    Detect = -1
    Remote = 1
    User = 2
    Manual = 3
End Enum

Public Class cTimeZone
    ''' <summary>
    ''' The same codes as TimeZonetype, as the file manager reads them.
    ''' </summary>
    Public Enum TimeZoneCalculationType
        REMOTE_TIMEZONE = TimeZonetype.Remote
        SELECT_GMT = TimeZonetype.User
        SELECT_SITE_LOCATION = TimeZonetype.Manual
    End Enum
End Class
End Namespace
