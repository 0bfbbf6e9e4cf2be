Namespace AutoFTPManager
''' <summary>
''' Values of frmNewProfileWizard's first constructor argument (duplicationflag) that have names.
''' The main window also passes 0 for a new profile from the File menu and 3 for one from the
''' quick connect and automated transfer commands.
''' </summary>
Public Enum NewProfileFormCallType
    ''' <summary>Prefilled from the profile g_iProfileRecordNumber; opens on the server page.</summary>
    CALL_DUPLICATE_PROFILE = 1
    ''' <summary>Prefilled from the quick connect profile named by the second argument.</summary>
    CALL_CONVERT_QUICKCONNECT_PROFILE = 2
End Enum

''' <summary>
''' The same call values as the wizard's constructor tests them.
''' </summary>
Public Enum enumProxyType
    ptOption_Duplicate = NewProfileFormCallType.CALL_DUPLICATE_PROFILE
    ptOption_CreateScript = NewProfileFormCallType.CALL_CONVERT_QUICKCONNECT_PROFILE
End Enum
End Namespace
