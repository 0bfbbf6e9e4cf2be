Namespace AutoFTPManager.AFMProfileFunctions
Partial Module modProfile
    ''' <summary>
    ''' The profile's action rule (m_actionrule), the same values as eAction: 0 replaces files by
    ''' time stamp (newer), 1 by size.
    ''' </summary>
    Public Enum eActionRules
        TIME_STAMP = 0
        SIZE = 1
    End Enum
End Module
End Namespace
