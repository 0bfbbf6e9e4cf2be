' Stores FTP profiles in one text file: a header line "count?v2.0", then one line per profile of
' 41 "?"-separated fields, with every line passed through CryptString, False on read and True on
' write. Writers read all lines into an array, close the file, build the new line with
' GetProfileInput, then recreate the file and write everything back. ProfileWrite, ProfileModify,
' DeleteProfile, both ProfileRead overloads and GetAllProfileRecords first call
' CheckProfileFileForChange, which creates or repairs the file under m_oProfileLock; if it changed
' anything, they return without doing their work. Duplicate "user@host" names get a "(nnn)" suffix
' on the host from GetUniqueProfileName.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms

Namespace AutoFTPManager.AFMProfileFunctions
Public Module modProfile
    ''' <summary>
    ''' Number of pieces a valid record line splits into on "?". Field 0 is the record number and
    ''' fields 1 to 39 come from GetProfileInput. The separator that GetProfileInput writes after
    ''' field 39 yields an empty 41st piece. CheckProfileFileForChange drops any line with a
    ''' different count, so adding a stored field means raising this value and moving every index
    ''' the readers use.
    ''' </summary>
    Private Const m_iProfileFileParamCount As Integer = 41
    ''' <summary>
    ''' Path opened by every routine in this module, so it has to be set before the first call to
    ''' any of them.
    ''' </summary>
    Public g_sProfileFileName As String
    ''' <summary>
    ''' Lock taken with Monitor.Enter by CheckProfileFileForChange, ProfileWrite, ProfileModify and
    ''' DeleteProfile around their read and rewrite passes. It is released on the normal path and in
    ''' both Catch blocks of each of them.
    ''' </summary>
    Private ReadOnly m_oProfileLock As New Object

    ''' <summary>
    ''' Maps "user@host" names (host with any suffix) to descriptions from field 30; filled by
    ''' BuildProfRedirectHash and read by GetProfileDescForName.
    ''' </summary>
    Public gProfNameToDesc As Hashtable

    ''' <summary>
    ''' Reverse of gProfNameToDesc, from description to "user@host" name, read by
    ''' GetProfileNameForDesc.
    ''' </summary>
    Public gProfDescToName As Hashtable

    Public g_sCleanUpCaheDir As String

    'Separator used in profile file
    Public Const g_sProfileFileSep As String = "?"

    'Global variable to track the profile being modified 
    Public g_iProfileRecordNumber As Integer

    ''' <summary>
    ''' Chooses between add and modify handling in GetProfileInput and GetUniqueProfileName. When
    ''' True, both leave the profile being edited out of their duplicate search, so a profile saved
    ''' under its own name keeps that name instead of gaining a suffix.
    ''' </summary>
    Public g_bModifyProfile As Boolean

    'Global help provider object for use in by various dialogs
    Public m_oGlobalHelpProvider As New System.Windows.Forms.HelpProvider

    'Properties used to return file/folder names from cleanup
    Public Structure udtCleanupFileRec
        Dim m_sName As String
        Dim m_bIsDirectory As Boolean
    End Structure

    Public Structure udtDownLoadRec
        Dim m_sName As String
        Dim m_bIsDirectory As Boolean
        Dim m_sDestDir As String
        Dim m_sParentDir As String
        Dim m_nFileSize As Long
        Dim m_sDate As String
    End Structure

    ''' <summary>
    ''' Points the shared HelpProvider at Help\Auto FTP Manager.chm under the startup folder on
    ''' every call, then ties oControl to the topic keyword sHelpString, so F1 on that control opens
    ''' that topic. Because the provider is one shared instance, every control registered here uses
    ''' the same help file.
    ''' </summary>
    Public Sub SetHelpString(ByRef oControl As System.Windows.Forms.Control, ByVal sHelpString As String)
        m_oGlobalHelpProvider.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\Help\Auto FTP Manager.chm"
        m_oGlobalHelpProvider.SetHelpNavigator(oControl, System.Windows.Forms.HelpNavigator.Topic)
        m_oGlobalHelpProvider.SetHelpKeyword(oControl, sHelpString)
    End Sub

    Public Structure udtDeleteRec
        Dim m_sPath As String
        Dim m_bIsDirectory As Boolean
    End Structure

    ''' <summary>
    ''' Proxy and dial-up settings as returned by GetRegConnDetails. The profile readers copy these
    ''' eight values into udtProfileRec instead of using fields 7 to 14 of the stored line.
    ''' </summary>
    Public Structure udtConnectionDetails
        Dim m_iProxyType As modFTPDecl.FTPConnectionTypes
        Dim m_sProxyName As String
        Dim m_iProxyPort As Integer
        Dim m_bUseAunthentication As Boolean
        Dim m_sLoginName As String
        Dim m_sLoginPassWord As String
        Dim m_sDialUpConnectionName As String
        Dim m_bAutoDialUp As Boolean
    End Structure

    ''' <summary>
    ''' Entry kinds used by ignore and include lists. GetIgnoreString and GetIncludeString store the
    ''' number as the second "&lt;" part of an entry, so FILE is written as "1", FOLDER as "2" and
    ''' EXTENSION as "3".
    ''' </summary>
    Public Enum IgnoreType
        FILE = 1
        FOLDER
        EXTENSION
    End Enum

    ''' <summary>
    ''' Kind of a new profile: the wizard keeps it in iProfileType, 1 for automated transfer and 0
    ''' for quick connect.
    ''' </summary>
    Public Enum enumProfileType
        rpType_QuickConnectProfile = 0
        rpType_AutomationProfile = 1
    End Enum

    ''' <summary>
    ''' Comparison rule stored in m_actionrule (field 37): 0 compares by time, 1 by size.
    ''' </summary>
    Public Enum eActionRules
        TIME_STAMP = 0
        SIZE = 1
    End Enum

    ''' <summary>
    ''' One ignore or include entry, packed as m_sName&lt;m_iType&lt;m_sPathOrDesc&lt;flag, with
    ''' m_bIsLocal written as "1" or "0". None of the parts may contain "&lt;" or "&gt;", because
    ''' those characters split the packed field.
    ''' </summary>
    Public Structure udtIgnoreRec
        Dim m_sName As String
        Dim m_iType As IgnoreType
        Dim m_sPathOrDesc As String
        Dim m_bIsLocal As Boolean
    End Structure

    ''' <summary>
    ''' In-memory form of one profile line. GetProfileInput writes its members into fields 1 to 39,
    ''' and the readers fill it back from the same indexes. m_sProfileName has no field of its own:
    ''' the readers set it from field 1, which is the host with any "(nnn)" suffix.
    ''' </summary>
    Public Structure udtProfileRec
        ''' <summary>
        ''' Field 1. On read it holds the host with any "(nnn)" suffix cut off. When the user@host
        ''' pair is already taken, GetProfileInput may replace it with a suffixed name such as
        ''' "srv(001)" before writing.
        ''' </summary>
        Dim m_sHostName As String
        ''' <summary>
        ''' Field 2; together with field 1 it forms the "user@host" name used for lookups and
        ''' duplicate checks.
        ''' </summary>
        Dim m_sUserName As String
        Dim m_sPassWord As String
        ''' <summary>
        ''' Field 4, also returned per record by GetLocalFolder.
        ''' </summary>
        Dim m_sLocalFolder As String
        ''' <summary>
        ''' Field 5, also returned per record by GetRemoteFolder.
        ''' </summary>
        Dim m_sRemoteFolder As String
        Dim m_bInclSubFol As Boolean
        ''' <summary>
        ''' Field 6, packed by GetIgnoreString and unpacked by GetIgnoreList; Nothing when the field
        ''' is empty.
        ''' </summary>
        Dim m_oIgnoreList As cIgnoreList
        ''' <summary>
        ''' Fields 7 to 14 are written from these eight members, but ProfileRead and
        ''' GetAllProfileRecords fill them from GetRegConnDetails instead of from the file.
        ''' </summary>
        Dim m_iProxyType As modFTPDecl.FTPConnectionTypes
        Dim m_sProxyName As String
        Dim m_iProxyPort As Integer
        Dim m_bUseAunthentication As Boolean
        Dim m_sLoginName As String
        Dim m_sLoginPassWord As String
        Dim m_sDialUpConnectionName As String
        Dim m_bAutoDialUp As Boolean
        ''' <summary>
        ''' Field 15. Numeric fields are written with Str, which puts a space before non-negative
        ''' values, so the readers use Val(Trim(...)); a non-numeric field reads as 0.
        ''' </summary>
        Dim m_iServerPort As Integer
        ''' <summary>
        ''' Fields 16 to 18 in declaration order; Short, so a stored value outside the Short range
        ''' fails the CType on read.
        ''' </summary>
        Dim m_iOperTimeout As Short
        Dim m_iDataTimeout As Short
        Dim m_iLoginRetries As Short
        ''' <summary>
        ''' Fields 22 to 25, in the order m_iRfnp, m_iLfnp, m_iLfoldernp, m_iRfoldernp.
        ''' </summary>
        Dim m_iRfnp As Short
        Dim m_iLfnp As Short
        Dim m_iLfoldernp As Short
        Dim m_iRfoldernp As Short
        ''' <summary>
        ''' Fields 35 and 36; they sit after the field 34 flag rather than next to the other Short
        ''' settings.
        ''' </summary>
        Dim m_ilsize As Short
        Dim m_irsize As Short
        Dim m_actionrule As Short
        ''' <summary>
        ''' Field 27, written as "1" or "0" and read as True only when exactly "1".
        ''' </summary>
        Dim m_bActive As Boolean
        ''' <summary>
        ''' Fields 19 to 21 hold these three flags, each as a bare "1" or "0".
        ''' </summary>
        Dim m_bResumeDownload As Boolean
        Dim m_bResumeUpload As Boolean
        Dim m_bSafeTransfer As Boolean
        ''' <summary>
        ''' Field 28; field 29 after it holds m_iCacheExpiry.
        ''' </summary>
        Dim m_bRemoteCache As Boolean
        ''' <summary>
        ''' Field 29, the only number written with ToString.Trim instead of Str, so it has no
        ''' leading space and the readers parse it with Val without Trim.
        ''' </summary>
        Dim m_iCacheExpiry As Integer
        Dim m_sProfileName As String
        ''' <summary>
        ''' Field 30. ProfileWrite and ProfileModify return this field of the saved line, and
        ''' BuildProfRedirectHash keys one of its tables on it.
        ''' </summary>
        Dim m_sProfileDesc As String
        ''' <summary>
        ''' Field 31, packed and unpacked the same way as the ignore list, through GetIncludeString
        ''' and GetIncludeList.
        ''' </summary>
        Dim m_oIncludeList As cIncludeList
        ''' <summary>
        ''' Fields 32 and 33, parsed with Val(Trim(...)) like the other Short settings.
        ''' </summary>
        Dim m_iLfNewer As Short
        Dim m_iRfNewer As Short
        ''' <summary>
        ''' Field 34. Unlike the other flags it is read through Val, so " 1" also counts as True.
        ''' </summary>
        Dim m_bChangeModificationTimeAfterUpload As Boolean
        ''' <summary>
        ''' Fields 38 and 39 are the last stored fields. GetProfileInput writes a separator after
        ''' field 39 as well, and that separator produces the empty final piece counted in
        ''' m_iProfileFileParamCount.
        ''' </summary>
        Dim m_iTimeZonetype As Integer
        Dim m_iTimeZoneDifference As Integer
    End Structure

    ''' <summary>
    ''' Appends udtProfile as the new last record and returns its description (field 30). It returns
    ''' Nothing when CheckProfileFileForChange changed the file first, and also on failure.
    ''' udtProfile is ByRef and is passed on ByRef to GetProfileInput, so a host renamed to avoid a
    ''' duplicate name comes back to the caller.
    ''' </summary>
    Public Function ProfileWrite(ByRef udtProfile As udtProfileRec) As String
        Dim oAsyncFile As New cAsyncFile
        Dim bFileOp As Boolean

        Dim iOldRecCount As Short
        Dim i As Short
        Dim iFileHandle As Short
        Dim sTemp As String
        Dim sProfileRecords() As String
        Dim sProfileRecord() As String
        Dim chSeparator() As System.Char
        Dim sTempRecord As String
        Dim oBugReport As frmSendError

        Try
            ' True means the file was created or repaired during this call. The record is not
            ' added and Nothing is returned, so callers have to check for Nothing.
            If CheckProfileFileForChange() Then Return Nothing

            ' Held until the rewritten file is closed, so CheckProfileFileForChange, ProfileModify
            ' and DeleteProfile on other threads cannot recreate the file between this read and
            ' the write below.
            System.Threading.Monitor.Enter(m_oProfileLock)


            bFileOp = False
            ' Retries the open at once, with no delay and no limit, for as long as it throws
            ' IOException. Any other exception goes to the outer Catch.
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' The header reads "count?v2.0". Val takes only the leading digits, so "3?v2.0" gives
            ' 3.
            sTemp = CryptString(oAsyncFile.ReadLine, False)
            'Optimization because all the records are stored in an array which grows
            'and shrinks a lot of times. Better to create an array as large as the number
            'of existing records and write the array to the file. After this modify the array
            'to include th enew record and then write it to the file.
            iOldRecCount = CType(Val(sTemp), Integer)
            ' Indexes 1 to the count hold the records and index 0 stays empty. With zero records a
            ' small array is made and the copy loops do not run.
            If iOldRecCount <> 0 Then ReDim sProfileRecords(iOldRecCount) Else ReDim sProfileRecords(1)
            For i = 1 To iOldRecCount
                sProfileRecords(i) = CryptString(oAsyncFile.ReadLine, False)
            Next
            oAsyncFile.Close()

            ' The new record number is the old count plus one, so three existing records give "4?"
            ' in front of the 39 fields. GetProfileInput runs here, after the file is closed and
            ' before FileMode.Create truncates it, because its duplicate check reads the file
            ' again through GetProfileList.
            sTempRecord = Trim(Str(iOldRecCount + 1)) & g_sProfileFileSep & GetProfileInput(udtProfile, 0)
            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    ' FileMode.Create truncates the file. From here on, the old records exist only
                    ' in sProfileRecords until they are written back.
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' Header with the new count, e.g. "4?v2.0", followed by the old lines unchanged and
            ' then the new line.
            oAsyncFile.PrintLine(CryptString(Trim(Str(iOldRecCount + 1) & g_sProfileFileSep & "v2.0"), True))
            For i = 1 To iOldRecCount
                oAsyncFile.PrintLine(CryptString(sProfileRecords(i), True))
            Next

            oAsyncFile.PrintLine(CryptString(sTempRecord, True))

            oAsyncFile.Close()

            ' The split is made on the plain line, before CryptString. Field 0 is the record
            ' number, so index 30 is the description.
            chSeparator = New System.Char() {g_sProfileFileSep}
            sProfileRecord = sTempRecord.Split(chSeparator)
            System.Threading.Monitor.Exit(m_oProfileLock)

            Return sProfileRecord(30)
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            Exit Function
        Catch oException As Exception
            'Clean up resources before displaying an error message
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            ' Any other failure is shown modally through frmSendError and the function returns
            ' Nothing.
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "ProfileWrite"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Returns the profile stored on 1-based line iProfileNumber, which must lie between 1 and the
    ''' header count. The result is a structure, so every failure path gives the caller a default
    ''' value with empty fields rather than Nothing. Host, user, folders, lists and transfer
    ''' settings come from the line; the proxy and dial-up values come from GetRegConnDetails.
    ''' </summary>
    Public Function ProfileRead(ByVal iProfileNumber As Integer) As udtProfileRec
        Dim sProfileData As String
        Dim iFileHandle As Integer
        Dim i As Short
        Dim udtProxySettings As udtConnectionDetails
        Dim sProfileRecords() As String
        Dim sProfileRecord() As String
        Dim udtProfileReturn As udtProfileRec

        Dim bFileOp As Boolean
        Dim oAsyncFile As New cAsyncFile
        Dim oBugReport As frmSendError

        Try
            ' After a create or repair, lines may have been removed or renumbered, so an empty
            ' structure is returned instead of reading a possibly different line.
            If CheckProfileFileForChange() Then Return udtProfileReturn

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' Reads the header, then one line per step, so after the loop sProfileData holds line
            ' iProfileNumber.
            sProfileData = CryptString(oAsyncFile.ReadLine, False)
            For i = 1 To iProfileNumber
                sProfileData = CryptString(oAsyncFile.ReadLine, False)
            Next i

            oAsyncFile.Close()

            ' Called after the file is closed. These settings replace whatever fields 7 to 14 of
            ' the line hold.
            udtProxySettings = GetRegConnDetails()

            ' Index 0 is the record number and is not used; index 1 is the host with any suffix
            ' still attached.
            sProfileRecords = Split(sProfileData, g_sProfileFileSep)
            udtProfileReturn.m_sProfileName = sProfileRecords(1)

            'incase the profile name inlcudes bracket in which case the first record will be
            'present
            sProfileRecord = Split(sProfileRecords(1), "(")
            ' Example: "srv(002)" splits into "srv" and "002)", so the host becomes "srv" while
            ' m_sProfileName keeps "srv(002)". A host without "(" is used whole.
            If UBound(sProfileRecord) = 0 Then
                udtProfileReturn.m_sHostName = sProfileRecords(1)
            Else
                udtProfileReturn.m_sHostName = sProfileRecord(0)
            End If

            udtProfileReturn.m_sUserName = sProfileRecords(2)
            udtProfileReturn.m_sPassWord = sProfileRecords(3)
            udtProfileReturn.m_sLocalFolder = sProfileRecords(4)
            udtProfileReturn.m_sRemoteFolder = sProfileRecords(5)
            udtProfileReturn.m_oIgnoreList = GetIgnoreList(sProfileRecords(6))
            udtProfileReturn.m_iProxyType = udtProxySettings.m_iProxyType
            udtProfileReturn.m_sProxyName = udtProxySettings.m_sProxyName
            udtProfileReturn.m_iProxyPort = udtProxySettings.m_iProxyPort
            udtProfileReturn.m_bUseAunthentication = udtProxySettings.m_bUseAunthentication
            udtProfileReturn.m_sLoginName = udtProxySettings.m_sLoginName
            udtProfileReturn.m_sLoginPassWord = udtProxySettings.m_sLoginPassWord
            udtProfileReturn.m_sDialUpConnectionName = udtProxySettings.m_sDialUpConnectionName
            udtProfileReturn.m_bAutoDialUp = udtProxySettings.m_bAutoDialUp
            ' Numbers were written with Str, which puts a space before non-negative values, hence
            ' the Trim before Val.
            udtProfileReturn.m_iServerPort = CType(Val(Trim(sProfileRecords(15))), Integer)
            udtProfileReturn.m_iOperTimeout = CType(Val(Trim(sProfileRecords(16))), Short)
            udtProfileReturn.m_iDataTimeout = CType(Val(Trim(sProfileRecords(17))), Short)
            udtProfileReturn.m_iLoginRetries = CType(Val(Trim(sProfileRecords(18))), Short)
            ' Flags are stored as "1" or "0" with no space, so an exact match on "1" is enough;
            ' any other text reads as False.
            If sProfileRecords(19) = "1" Then
                udtProfileReturn.m_bResumeDownload = True
            Else
                udtProfileReturn.m_bResumeDownload = False
            End If
            If sProfileRecords(20) = "1" Then
                udtProfileReturn.m_bResumeUpload = True
            Else
                udtProfileReturn.m_bResumeUpload = False
            End If
            If sProfileRecords(21) = "1" Then
                udtProfileReturn.m_bSafeTransfer = True
            Else
                udtProfileReturn.m_bSafeTransfer = False
            End If
            udtProfileReturn.m_iRfnp = CType(Val(Trim(sProfileRecords(22))), Short)
            udtProfileReturn.m_iLfnp = CType(Val(Trim(sProfileRecords(23))), Short)
            udtProfileReturn.m_iLfoldernp = CType(Val(Trim(sProfileRecords(24))), Short)
            udtProfileReturn.m_iRfoldernp = CType(Val(Trim(sProfileRecords(25))), Short)
            If sProfileRecords(26) = "1" Then
                udtProfileReturn.m_bInclSubFol = True
            Else
                udtProfileReturn.m_bInclSubFol = False
            End If
            If sProfileRecords(27) = "1" Then
                udtProfileReturn.m_bActive = True
            Else
                udtProfileReturn.m_bActive = False
            End If
            If sProfileRecords(28) = "1" Then
                udtProfileReturn.m_bRemoteCache = True
            Else
                udtProfileReturn.m_bRemoteCache = False
            End If
            udtProfileReturn.m_iCacheExpiry = CType(Val(sProfileRecords(29)), Integer)
            udtProfileReturn.m_sProfileDesc = sProfileRecords(30)
            udtProfileReturn.m_oIncludeList = GetIncludeList(sProfileRecords(31))
            udtProfileReturn.m_iLfNewer = CType(Val(Trim(sProfileRecords(32))), Short)
            udtProfileReturn.m_iRfNewer = CType(Val(Trim(sProfileRecords(33))), Short)
            ' Field 34 is compared through Val rather than as text, so " 1" or "1.0" also give
            ' True.
            If Val(Trim(sProfileRecords(34))) = 1 Then
                udtProfileReturn.m_bChangeModificationTimeAfterUpload = True
            Else
                udtProfileReturn.m_bChangeModificationTimeAfterUpload = False
            End If
            udtProfileReturn.m_ilsize = CType(Val(Trim(sProfileRecords(35))), Short)
            udtProfileReturn.m_irsize = CType(Val(Trim(sProfileRecords(36))), Short)
            udtProfileReturn.m_actionrule = CType(Val(Trim(sProfileRecords(37))), Short)
            udtProfileReturn.m_iTimeZonetype = CType(Val(Trim(sProfileRecords(38))), Integer)

            udtProfileReturn.m_iTimeZoneDifference = CType(Val(Trim(sProfileRecords(39))), Integer)


            System.Threading.Monitor.Exit(oAsyncFile)
            Return udtProfileReturn
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            ' The exact message "Cannot access a closed file." gets a silent report. dontsendflag
            ' is set and sendingbugreport is called without showing the form, and an empty
            ' structure is returned.
            If String.Compare(oException.Message, "Cannot access a closed file.") = 0 Then
                'ignore as it is an error, we can do nothing
                'if the error occured because of some other thread
                oBugReport = New frmSendError
                With oBugReport
                    .FormNameForBug = "modProfile"
                    .SubroutineNameForBug = "GetProfileList"
                    .ErrDescriptionForBug = oException.Message
                    .Errn = -1
                    .ErrStacktrace = oException.StackTrace
                    .Errp = oException.Source
                    .dontsendflag = True
                    .sendingbugreport()
                End With
                Exit Function
            End If


            ' Every other failure shows the error form modally, and then an empty structure is
            ' returned.
            Dim fr As New frmSendError
            With fr
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "ProfileRead(int)"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            fr.ShowDialog()
        End Try


    End Function

    ''' <summary>
    ''' Looks the profile up by its "user@host" name, with the host including any "(nnn)" suffix,
    ''' and parses that line the same way as the numbered overload. The match is exact and
    ''' case-sensitive. An unknown name returns Nothing, which for this structure means a default
    ''' value with empty fields.
    ''' </summary>
    Public Function ProfileRead(ByVal sProfileName As String) As udtProfileRec
        Dim sProfileData As String
        Dim iFileHandle As Integer
        Dim i As Short
        Dim udtProxySettings As udtConnectionDetails
        Dim sProfileRecords() As String
        Dim sProfileRecord() As String
        Dim udtProfileReturn As udtProfileRec
        Dim iProfileLine As Integer
        Dim bFileOp As Boolean
        Dim oAsyncFile As New cAsyncFile
        Dim oBugReport As frmSendError
        Try
            If CheckProfileFileForChange() Then
                Return Nothing
            End If

            System.Threading.Monitor.Enter(oAsyncFile)

            ' GetProfileList puts the name of line i at index i, so the matching index is also the
            ' line number to read.
            sProfileRecord = GetProfileList()
            For i = 1 To UBound(sProfileRecord)
                If sProfileName = sProfileRecord(i) Then
                    iProfileLine = i
                    Exit For
                End If
            Next

            ' Zero means no entry matched the name.
            If iProfileLine = 0 Then Return Nothing

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            ' Skips the header and reads on until line iProfileLine.
            sProfileData = CryptString(oAsyncFile.ReadLine, False)
            For i = 1 To iProfileLine
                sProfileData = CryptString(oAsyncFile.ReadLine, False)
            Next i
            oAsyncFile.Close()

            udtProxySettings = GetRegConnDetails()
            ' Field indexes and parsing rules match the numbered overload: fields 7 to 14 are
            ' replaced by GetRegConnDetails, flags are tested against "1", and numbers go through
            ' Val(Trim(...)).
            sProfileRecords = Split(sProfileData, g_sProfileFileSep)
            udtProfileReturn.m_sProfileName = sProfileRecords(1)

            'incase the profile name inlcudes bracket in which case the first record will be
            'present
            sProfileRecord = Split(sProfileRecords(1), "(")
            If UBound(sProfileRecord) = 0 Then
                udtProfileReturn.m_sHostName = sProfileRecords(1)
            Else
                udtProfileReturn.m_sHostName = sProfileRecord(0)
            End If

            udtProfileReturn.m_sUserName = sProfileRecords(2)
            udtProfileReturn.m_sPassWord = sProfileRecords(3)
            udtProfileReturn.m_sLocalFolder = sProfileRecords(4)
            udtProfileReturn.m_sRemoteFolder = sProfileRecords(5)
            udtProfileReturn.m_oIgnoreList = GetIgnoreList(sProfileRecords(6))
            udtProfileReturn.m_iProxyType = udtProxySettings.m_iProxyType
            udtProfileReturn.m_sProxyName = udtProxySettings.m_sProxyName
            udtProfileReturn.m_iProxyPort = udtProxySettings.m_iProxyPort
            udtProfileReturn.m_bUseAunthentication = udtProxySettings.m_bUseAunthentication
            udtProfileReturn.m_sLoginName = udtProxySettings.m_sLoginName
            udtProfileReturn.m_sLoginPassWord = udtProxySettings.m_sLoginPassWord
            udtProfileReturn.m_sDialUpConnectionName = udtProxySettings.m_sDialUpConnectionName
            udtProfileReturn.m_bAutoDialUp = udtProxySettings.m_bAutoDialUp
            udtProfileReturn.m_iServerPort = CType(Val(Trim(sProfileRecords(15))), Integer)
            udtProfileReturn.m_iOperTimeout = CType(Val(Trim(sProfileRecords(16))), Short)
            udtProfileReturn.m_iDataTimeout = CType(Val(Trim(sProfileRecords(17))), Short)
            udtProfileReturn.m_iLoginRetries = CType(Val(Trim(sProfileRecords(18))), Short)
            If sProfileRecords(19) = "1" Then
                udtProfileReturn.m_bResumeDownload = True
            Else
                udtProfileReturn.m_bResumeDownload = False
            End If
            If sProfileRecords(20) = "1" Then
                udtProfileReturn.m_bResumeUpload = True
            Else
                udtProfileReturn.m_bResumeUpload = False
            End If
            If sProfileRecords(21) = "1" Then
                udtProfileReturn.m_bSafeTransfer = True
            Else
                udtProfileReturn.m_bSafeTransfer = False
            End If
            udtProfileReturn.m_iRfnp = CType(Val(Trim(sProfileRecords(22))), Short)
            udtProfileReturn.m_iLfnp = CType(Val(Trim(sProfileRecords(23))), Short)
            udtProfileReturn.m_iLfoldernp = CType(Val(Trim(sProfileRecords(24))), Short)
            udtProfileReturn.m_iRfoldernp = CType(Val(Trim(sProfileRecords(25))), Short)
            If sProfileRecords(26) = "1" Then
                udtProfileReturn.m_bInclSubFol = True
            Else
                udtProfileReturn.m_bInclSubFol = False
            End If
            If sProfileRecords(27) = "1" Then
                udtProfileReturn.m_bActive = True
            Else
                udtProfileReturn.m_bActive = False
            End If
            If sProfileRecords(28) = "1" Then
                udtProfileReturn.m_bRemoteCache = True
            Else
                udtProfileReturn.m_bRemoteCache = False
            End If
            udtProfileReturn.m_iCacheExpiry = CType(Val(sProfileRecords(29)), Integer)
            udtProfileReturn.m_sProfileDesc = sProfileRecords(30)
            udtProfileReturn.m_oIncludeList = GetIncludeList(sProfileRecords(31))
            udtProfileReturn.m_iLfNewer = CType(Val(Trim(sProfileRecords(32))), Short)
            udtProfileReturn.m_iRfNewer = CType(Val(Trim(sProfileRecords(33))), Short)
            If Val(Trim(sProfileRecords(34))) = 1 Then
                udtProfileReturn.m_bChangeModificationTimeAfterUpload = True
            Else
                udtProfileReturn.m_bChangeModificationTimeAfterUpload = False
            End If
            udtProfileReturn.m_ilsize = CType(Val(Trim(sProfileRecords(35))), Short)
            udtProfileReturn.m_irsize = CType(Val(Trim(sProfileRecords(36))), Short)
            udtProfileReturn.m_actionrule = CType(Val(Trim(sProfileRecords(37))), Short)
            udtProfileReturn.m_iTimeZonetype = CType(Val(Trim(sProfileRecords(38))), Integer)
            udtProfileReturn.m_iTimeZoneDifference = CType(Val(Trim(sProfileRecords(39))), Integer)
            System.Threading.Monitor.Exit(oAsyncFile)
            Return udtProfileReturn
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            ' A closed-stream message gets the silent report; all other failures show the form.
            ' Both paths return an empty structure.
            If String.Compare(oException.Message, "Cannot access a closed file.") = 0 Then
                'ignore as it is an error, we can do nothing
                'if the error occured because of some other thread
                oBugReport = New frmSendError
                With oBugReport
                    .FormNameForBug = "modProfile"
                    .SubroutineNameForBug = "GetProfileList"
                    .ErrDescriptionForBug = oException.Message
                    .Errn = -1
                    .ErrStacktrace = oException.StackTrace
                    .Errp = oException.Source
                    .dontsendflag = True
                    .sendingbugreport()
                End With
                Exit Function

            End If

            Dim fr As New frmSendError
            With fr
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "ProfileRead(str)"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            fr.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Builds fields 1 to 39 of a record line, each followed by "?". Before that, it makes the host
    ''' unique when "user@host" already names another profile. The caller adds the record number and
    ''' a separator in front. iProfileNumber is passed on to GetUniqueProfileName so that the
    ''' profile being modified is left out of its search.
    ''' </summary>
    Private Function GetProfileInput(ByRef udtProfile As udtProfileRec, Optional ByVal iProfileNumber As Short = 0) As String
        Dim i As Short
        Dim sProfile As String
        Dim sProfileList() As String

        'See if the new profilename exists in the list of profiles
        'If it does append a number to its end
        Try
            ' sProfileList(i) is the "user@host" name on line i; index 0 is empty and not checked.
            sProfileList = GetProfileList()
            ' In modify mode the comparison ignores case, skips the profile's own line
            ' g_iProfileRecordNumber, and stops at the first clash. In add mode the user name is
            ' trimmed first and the loop continues after a rename, so later entries are compared
            ' against the already changed host.
            For i = 1 To UBound(sProfileList)
                'in modify condition the profile name will obviously be present

                If (udtProfile.m_sUserName & "@" & udtProfile.m_sHostName).ToUpper = sProfileList(i).ToUpper And _
                g_bModifyProfile And Not i = g_iProfileRecordNumber Then
                    ' Only the host changes. For "bob@srv", GetUniqueProfileName returns e.g.
                    ' "srv(001)", and the user name stays as it was.
                    udtProfile.m_sHostName = GetUniqueProfileName(udtProfile.m_sUserName & "@" & udtProfile.m_sHostName, iProfileNumber)
                    Exit For
                End If
                'in add condition we should complain even if it is present once.
                If (udtProfile.m_sUserName.Trim.ToUpper & "@" & udtProfile.m_sHostName).ToUpper = sProfileList(i).ToUpper And Not g_bModifyProfile Then
                    udtProfile.m_sHostName = GetUniqueProfileName(udtProfile.m_sUserName & "@" & udtProfile.m_sHostName, iProfileNumber)
                End If
            Next

            ' sProfile starts as Nothing, and & treats Nothing as an empty string, so the first
            ' field needs no special case.
            sProfile = sProfile & udtProfile.m_sHostName & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sUserName & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sPassWord & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sLocalFolder & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sRemoteFolder & g_sProfileFileSep

            ' An empty or missing list gives Nothing here, which writes an empty field;
            ' GetIgnoreList turns that back into Nothing.
            sProfile = sProfile & GetIgnoreString(udtProfile.m_oIgnoreList) & g_sProfileFileSep
            ' Fields 7 to 14 are written from the structure, although the readers take these
            ' values from GetRegConnDetails.
            sProfile = sProfile & Str(udtProfile.m_iProxyType) & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sProxyName & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iProxyPort) & g_sProfileFileSep
            ' Booleans are written as a bare "1" or "0", the exact text the readers test for.
            If udtProfile.m_bUseAunthentication Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            sProfile = sProfile & udtProfile.m_sLoginName & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sLoginPassWord & g_sProfileFileSep
            sProfile = sProfile & udtProfile.m_sDialUpConnectionName & g_sProfileFileSep
            If udtProfile.m_bAutoDialUp Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            ' Str(21) gives " 21" with a leading space, which is why the readers Trim before Val.
            sProfile = sProfile & Str(udtProfile.m_iServerPort) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iOperTimeout) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iDataTimeout) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iLoginRetries) & g_sProfileFileSep
            If udtProfile.m_bResumeDownload Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            If udtProfile.m_bResumeUpload Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            If udtProfile.m_bSafeTransfer Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            sProfile = sProfile & Str(udtProfile.m_iRfnp) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iLfnp) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iLfoldernp) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iRfoldernp) & g_sProfileFileSep
            If udtProfile.m_bInclSubFol Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            If udtProfile.m_bActive Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            If udtProfile.m_bRemoteCache Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            ' ToString.Trim is used here instead of Str, so this field has no leading space.
            sProfile = sProfile & udtProfile.m_iCacheExpiry.ToString.Trim & g_sProfileFileSep
            ' A "?" inside the description or any other text field would add pieces to the line.
            ' CheckProfileFileForChange would then drop that line as corrupt because it no longer
            ' splits into 41 pieces.
            sProfile = sProfile & udtProfile.m_sProfileDesc & g_sProfileFileSep
            sProfile = sProfile & GetIncludeString(udtProfile.m_oIncludeList) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iLfNewer) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iRfNewer) & g_sProfileFileSep
            If udtProfile.m_bChangeModificationTimeAfterUpload Then
                sProfile = sProfile & "1" & g_sProfileFileSep
            Else
                sProfile = sProfile & "0" & g_sProfileFileSep
            End If
            sProfile = sProfile & Str(udtProfile.m_ilsize) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_irsize) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_actionrule) & g_sProfileFileSep
            sProfile = sProfile & Str(udtProfile.m_iTimeZonetype) & g_sProfileFileSep
            ' The separator after the last field makes the split produce an empty 41st piece,
            ' which m_iProfileFileParamCount counts.
            sProfile = sProfile & Str(udtProfile.m_iTimeZoneDifference) & g_sProfileFileSep


            GetProfileInput = sProfile

            Exit Function
        Catch ex As Exception
            ' A failure shows the error form modally and the function returns Nothing.
            Dim fr As New frmSendError
            With fr
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "getProfileInput"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fr.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Returns the count from the header line, e.g. 3 for "3?v2.0", without comparing it to the
    ''' record lines; failures return 0. It does not call CheckProfileFileForChange, so it reads the
    ''' file as it stands.
    ''' </summary>
    Public Function GetProfilesCount() As Short
        Dim sData As String
        Dim iFileHandle As Short
        Dim oAsyncFile As New cAsyncFile
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError

        Try
            System.Threading.Monitor.Enter(oAsyncFile)
            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' Only the header is read; Val below stops at the "?".
            sData = CryptString(oAsyncFile.ReadLine, False)
            oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            GetProfilesCount = CType(Val(Trim(sData)), Short)
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            ' For a closed-stream message the report is sent silently with dontsendflag set, and
            ' the result is 0.
            If String.Compare(oException.Message, "Cannot access a closed file.") = 0 Then
                'ignore as it is an error, we can do nothing
                'if the error occured because of some other thread
                oBugReport = New frmSendError
                With oBugReport
                    .FormNameForBug = "modProfile"
                    .SubroutineNameForBug = "GetProfileList"
                    .ErrDescriptionForBug = oException.Message
                    .Errn = -1
                    .ErrStacktrace = oException.StackTrace
                    .Errp = oException.Source
                    .dontsendflag = True
                    .sendingbugreport()
                End With
                Exit Function
            End If
            ' Any other failure shows the error form and the result is 0.
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "getProfilesCount"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Removes the record on 1-based line iProfileNumber and renumbers the records after it. It
    ''' returns True once the file is written, and False when CheckProfileFileForChange changed the
    ''' file first or when a step fails. Example with four records, deleting record 2: the header
    ''' becomes "3?v2.0", record 1 is copied unchanged, and records 3 and 4 are written as "2?..."
    ''' and "3?...".
    ''' </summary>
    Public Function DeleteProfile(ByVal iProfileNumber As Short) As Boolean
        Dim i As Short
        Dim iProfileCount As Short
        Dim sProfileData As String
        Dim iFileHandle As Short
        Dim sProfile() As String
        Dim sProfileDetails() As String
        Dim j As Short
        Dim bFileOp As Boolean
        Dim oAsyncFile As New cAsyncFile
        Dim oBugReport As frmSendError

        Try
            If CheckProfileFileForChange() Then Return False

            System.Threading.Monitor.Enter(m_oProfileLock)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            ' Header line; Val below reads its leading count.
            sProfileData = CryptString(oAsyncFile.ReadLine, False)
            iProfileCount = CType(Val(sProfileData), Integer)

            'Create a temp array to store all the profiles in the file
            If iProfileCount > 0 Then
                ' Records go into index 1 onward. The loop reads to end of file rather than up to
                ' the count, and the array has room for one more line than the header states.
                ReDim sProfile(iProfileCount + 1)
                i = 1
                'Read the file to get all the profile details
                While Not oAsyncFile.EOF
                    sProfileData = CryptString(oAsyncFile.ReadLine, False)
                    sProfile(i) = sProfileData
                    i = i + 1
                End While
            End If
            oAsyncFile.Close()

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' The header count drops by one. The records before the deleted one are then copied
            ' unchanged.
            oAsyncFile.PrintLine(CryptString(Trim(Str(iProfileCount - 1)) & g_sProfileFileSep & "v2.0", True))

            For i = 1 To iProfileNumber - 1
                oAsyncFile.PrintLine(CryptString(sProfile(i), True))
            Next

            ' Each later record has field 0 rewritten to its new position. All other pieces are
            ' rejoined, including the empty last piece, so the line still splits into 41 pieces.
            For i = iProfileNumber + 1 To iProfileCount

                'To make sure that the profile number is adjusted when a file is deleted
                sProfileDetails = Split(sProfile(i), g_sProfileFileSep)
                ' Str gives " 2" for 2, so Trim keeps the record number free of a leading space.
                sProfile(i) = Trim(Str(i - 1))
                For j = LBound(sProfileDetails) + 1 To UBound(sProfileDetails)
                    sProfile(i) = sProfile(i) & g_sProfileFileSep & sProfileDetails(j)
                Next
                oAsyncFile.PrintLine(CryptString(sProfile(i), True))
            Next
            oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            Return True
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            Exit Function
        Catch oException As Exception
            ' Any failure closes the file, releases the lock and shows the error form, and the
            ' result is False.
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "DeleteProfile"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    'Function to get all profile record
    Public Function GetProfileList() As String()
        Dim sProfileData As String
        Dim iFileHandle As Short
        Dim i As Short
        Dim sProfileList() As String
        Dim iProfileCount As Short
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileDetails() As String
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError

        Try

            ' The array size comes from the header count, so index i holds the name on line i and
            ' index 0 stays empty. With no records the array has only index 0, and loops over 1 To
            ' UBound do nothing.
            iProfileCount = GetProfilesCount()

            If iProfileCount = 0 Then
                ReDim sProfileList(0)
            Else
                ReDim sProfileList(iProfileCount)
            End If

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' Skips the header line before reading the records.
            sProfileData = CryptString(oAsyncFile.ReadLine(), False)

            For i = 1 To iProfileCount
                sProfileData = CryptString(oAsyncFile.ReadLine(), False)
                sProfileDetails = Split(sProfileData, g_sProfileFileSep)
                ' The name is the user (field 2), then "@", then the host with any suffix (field
                ' 1), e.g. "bob@srv(001)". ProfileRead(String), GetProfileInput and
                ' GetUniqueProfileName all match against this form.
                sProfileList(i) = sProfileDetails(2) & "@" & sProfileDetails(1)
            Next
            oAsyncFile.Close()

            System.Threading.Monitor.Exit(oAsyncFile)
            Return sProfileList
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            ' For a closed-stream message the report is sent silently and the result is Nothing.
            If String.Compare(oException.Message, "Cannot access a closed file.") = 0 Then
                'ignore as it is an error, we can do nothing
                'if the error occured because of some other thread
                oBugReport = New frmSendError
                With oBugReport
                    .FormNameForBug = "modProfile"
                    .SubroutineNameForBug = "GetProfileList"
                    .ErrDescriptionForBug = oException.Message
                    .Errn = -1
                    .ErrStacktrace = oException.StackTrace
                    .Errp = oException.Source
                    .dontsendflag = True
                    .sendingbugreport()
                End With
                Exit Function
            End If
            ' Other failures show the error form and return Nothing.
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetProfileList"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Given "user@host", returns a host part only. Normally that host carries a three-digit suffix
    ''' one above the highest suffix among names that begin with the same text. In modify mode it
    ''' can instead be the current host, when that keeps the name unique. iProfileNumber is the line
    ''' left out of the search; 0 leaves nothing out, because index 0 of the list is empty.
    ''' </summary>
    Public Function GetUniqueProfileName(ByVal sProfileName As String, Optional ByVal iProfileNumber As Short = 0) As String
        Dim sTemp As String
        Dim i As Short
        Dim iCount As Short
        Dim sProfileList() As String
        Dim bProfileExist As Boolean
        Dim sProfileInfo() As String

        Dim oBugReport As frmSendError

        Try
            iCount = 0
            bProfileExist = False
            sProfileList = GetProfileList()
            'If the action is modify run a different loop such that the profile is compared with 
            'all except the profile number passed in. This is to ensure that if the profilename
            'is same as before the routine returns the old name. This will stop the popup from 
            'taking place.
            If g_bModifyProfile Then
                ' sTemp starts as the part after the first "@". It is returned unchanged when the
                ' name turns out to be free.
                sProfileInfo = Split(sProfileName, "@")
                sTemp = sProfileInfo(1)
                'special case. If a hostname/int is x and another host/int is x(001) then it will fail to return
                'x(002). this is because the routine very below returns the first occurance of the profile.
                'yet again this is a special case.
                ' this special case occurs when the id matches entirely
                If sProfileName.ToUpper = Strings.Left(sProfileList(iProfileNumber), Len(sProfileName)).ToUpper Then
                    'If it does match case insensitive match then check if we are on prefix or not
                    If Strings.Mid(sProfileList(iProfileNumber), Len(sProfileName) + 1, 1) = "(" Then
                        'we know we are on prefix with different cases if we are in this part of conditial
                        sProfileInfo = Split(sProfileList(iProfileNumber), "@")
                        sTemp = sProfileInfo(1)
                        Return sTemp
                    End If
                End If
                'check wether the hostname is different!
                For i = 1 To UBound(sProfileList)
                    If sProfileName.ToUpper = sProfileList(i).ToUpper Then
                        bProfileExist = True
                    End If
                Next
                If Not bProfileExist Then
                    Return sTemp
                End If
                'End of special case
            End If

            ' General search over every other line whose start matches the name, ignoring case. A
            ' match without "(" leaves iCount at 0, so a plain duplicate gets "(000)". A match
            ' with "(" raises iCount to its number plus one when that number is not below iCount,
            ' which ends at the highest suffix plus one.
            For i = 1 To UBound(sProfileList)
                'If the profilename appears even once reject it
                If sProfileName.ToUpper = Left(sProfileList(i), Len(sProfileName)).ToUpper And Not (i = iProfileNumber) Then
                    sProfileInfo = Split(sProfileList(i), "(")
                    If UBound(sProfileInfo) = 0 And iCount = 0 Then
                        iCount = 0
                    ElseIf UBound(sProfileInfo) <> 0 Then
                        ' Val("002)") is 2 because Val stops at ")". Example: "bob@srv" and
                        ' "bob@srv(000)" exist; the first leaves iCount at 0 and the second sets
                        ' it to 1, so the result is "srv(001)".
                        If Val(sProfileInfo(1)) > iCount Or Val(sProfileInfo(1)) = iCount Then
                            iCount = Val(Trim(sProfileInfo(1))) + 1
                        End If
                    End If
                End If
            Next
            ' The "000" format pads to three digits, so 1 becomes "001"; 1000 or more prints every
            ' digit.
            sTemp = Format(iCount, "000")
            ' Only the second "@"-separated part is kept, because the caller stores the result as
            ' the host while the user name stays separate.
            sProfileInfo = Split(sProfileName, "@")
            sTemp = sProfileInfo(1) & "(" & sTemp & ")"

            Return sTemp

        Catch ex As Exception
            ' Failures show the error form and the function returns Nothing.
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetUniqueProfileName"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the record on 1-based line iProfileNumber with udtProfile, keeping its record
    ''' number and the file's count. It returns the saved description (field 30), or Nothing when
    ''' CheckProfileFileForChange changed the file first. Like ProfileWrite, it reads every line,
    ''' closes the file, builds the new line, then recreates the file and writes it back while
    ''' holding m_oProfileLock.
    ''' </summary>
    Public Function ProfileModify(ByVal iProfileNumber As Short, ByRef udtProfile As udtProfileRec) As String
        Dim sProfileData As String
        Dim sTempProfileData As String
        Dim i As Short
        Dim iFileHandle, iProfileCount As Short
        Dim sProfileRecords() As String
        Dim bFileOp As Boolean
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileRecord() As String
        Dim chSeparator() As System.Char
        Dim oBugReport As frmSendError
        Try
            If CheckProfileFileForChange() Then Return Nothing

            System.Threading.Monitor.Enter(m_oProfileLock)
            ' The count comes from the header. sProfileRecords index i holds line i and index 0
            ' stays empty.
            iProfileCount = GetProfilesCount()
            If iProfileCount = 0 Then
                ReDim sProfileRecords(0)
            Else
                ReDim sProfileRecords(iProfileCount)
            End If

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            sProfileData = CryptString(oAsyncFile.ReadLine, False)
            For i = 1 To iProfileCount
                sProfileRecords(i) = CryptString(oAsyncFile.ReadLine, False)
            Next

            oAsyncFile.Close()

            ' Field 0 stays iProfileNumber. GetProfileInput gets the number so that
            ' GetUniqueProfileName skips this line. It runs before the truncating open below
            ' because it reads the file again.
            sTempProfileData = Trim(Str(iProfileNumber)) & g_sProfileFileSep & GetProfileInput(udtProfile, iProfileNumber)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            ' The count is unchanged. Lines before the edited one are copied, then the new line is
            ' written, then the lines after it.
            oAsyncFile.PrintLine(CryptString(Trim(Str(iProfileCount)) & g_sProfileFileSep & "v2.0", True))
            For i = 1 To iProfileNumber - 1
                oAsyncFile.PrintLine(CryptString(sProfileRecords(i), True))
            Next

            oAsyncFile.PrintLine(CryptString(sTempProfileData, True))

            For i = iProfileNumber + 1 To iProfileCount
                oAsyncFile.PrintLine(CryptString(sProfileRecords(i), True))
            Next

            oAsyncFile.Close()
            ' Field 30 of the new plain line is the description that the function returns.
            chSeparator = New System.Char() {g_sProfileFileSep}
            sProfileRecord = sTempProfileData.Split(chSeparator)
            System.Threading.Monitor.Exit(m_oProfileLock)
            Return sProfileRecord(30)
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            ' Any failure closes the file, releases the lock, shows the error form and returns
            ' Nothing.
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "ProfileModify"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Brings the profile file into a known state in a series of passes under m_oProfileLock. Each
    ''' pass reopens, reads and closes the file, and recreates it only when it finds a problem; the
    ''' last pass rewrites the file whenever it has records. The result is True when the file was
    ''' created, its header was reset, its count was corrected, corrupt lines were dropped or
    ''' records were renumbered. Callers then abandon their own work for that call.
    ''' </summary>
    Public Function CheckProfileFileForChange() As Boolean
        Dim sProfileData() As String  'This data is stored in this array
        Dim sDataCount As String
        Dim iFileHandle As Integer
        Dim sTemporary() As String   'To hold temporarily the data read before its added to the actual array
        Dim iNoOfLinesRead As Integer
        Dim i, iRecordToModify As Integer
        Dim sTempStr() As String
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError
        Dim oAsyncFile As New cAsyncFile
        Dim bEncountered As Boolean
        Dim iCorruptLines() As Integer
        Dim iLoopCounter, j As Integer

        Try
            iRecordToModify = -1
            iFileHandle = FreeFile()
            ' Held for the whole method, so no writer recreates the file between these passes.
            System.Threading.Monitor.Enter(m_oProfileLock)
            'If the file does not exist then create it and write the first line into it
            'showing the profile count as zero. This ensures that the file is always available

            If System.IO.File.Exists(g_sProfileFileName) = False Then

                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While


                ' Zero records and the "v2.0" tag. The result becomes True, and the later passes
                ' still run on the new file.
                oAsyncFile.PrintLine(CryptString("0" & g_sProfileFileSep & "v2.0", True))
                oAsyncFile.Close()
                CheckProfileFileForChange = True
            End If

            'When we try to open a profile file which will not have any data the open method will throw an error
            'as the file size is zero i do not want to write the file size as zero. that will kill the whole purpose
            'of the file as in our case it would result in a file with zero profiles and we have no data available.
            'hence we attempt to open the file check if it is not zero then write one and close it

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            ' An empty file, or a first line that reads back as "", is replaced by the bare header
            ' "0?v2.0". Any other lines in the file are discarded.
            If Not oAsyncFile.EOF Then
                ' fix unable to read no of profiles in file
                sDataCount = CryptString(oAsyncFile.ReadLine, False)
                If sDataCount = "" Then
                    oAsyncFile.Close()
                    bFileOp = False
                    While Not bFileOp
                        Try
                            iFileHandle = FreeFile()
                            oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                            bFileOp = True
                        Catch ioe As System.IO.IOException
                            bFileOp = False
                        End Try
                    End While

                    oAsyncFile.PrintLine(CryptString("0" & g_sProfileFileSep & "v2.0", True))
                    oAsyncFile.Close()
                    CheckProfileFileForChange = True
                End If
            Else
                oAsyncFile.Close()
                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While

                oAsyncFile.PrintLine(CryptString("0" & g_sProfileFileSep & "v2.0", True))
                oAsyncFile.Close()
                CheckProfileFileForChange = True
            End If
            oAsyncFile.Close()

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            'this should read the first line in the file which is the number of profiles in the file
            sDataCount = CryptString(oAsyncFile.ReadLine, False)
            ' Only the text before "?" is tested below, so "3?v2.0" counts as numeric.
            sTemporary = sDataCount.Split(New System.Char() {g_sProfileFileSep})
            If Not sTemporary Is Nothing Then sDataCount = sTemporary(0)

            'If the data in the first line is a string then we have a new file in old format!
            If Not IsNumeric(sDataCount) Then
                'Another format the file is in the form of all the profile data in a single
                'v1.2 format
                iNoOfLinesRead = 0
                ' Old format: the first line is not a count, so every remaining line is taken as a
                ' record and collected in order.
                While Not oAsyncFile.EOF

                    If sProfileData Is Nothing Then
                        ReDim sProfileData(0)
                    Else
                        ReDim Preserve sProfileData(UBound(sProfileData) + 1)
                    End If

                    sDataCount = CryptString(oAsyncFile.ReadLine, False)
                    sProfileData(UBound(sProfileData)) = sDataCount
                    iNoOfLinesRead = iNoOfLinesRead + 1
                End While

                oAsyncFile.Close()

                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While

                ' The old first line is not copied. The header count written is the number of
                ' lines copied plus one; the next pass rewrites it when it differs from the number
                ' of non-blank lines found.
                oAsyncFile.PrintLine(CryptString(Trim(Str(iNoOfLinesRead + 1) & g_sProfileFileSep & "v2.0"), True))
                If Not sProfileData Is Nothing Then
                    For i = 0 To UBound(sProfileData)
                        oAsyncFile.PrintLine(CryptString(sProfileData(i), True))
                    Next
                End If
            End If
            iRecordToModify = -1
            sProfileData = Nothing
            oAsyncFile.Close()


            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            sDataCount = CryptString(oAsyncFile.ReadLine, False)
            ' Header count, to compare against the number of non-blank record lines read below.
            iRecordToModify = CType(Val(sDataCount), Integer)

            'This will store the original number of profiles present
            'When we read through the file we store in the array only the valid ones
            'If this count differs then at the end of the file read the file is truncated to reload
            'the valid records
            i = 0
            ' Blank lines are skipped, so i ends as the number of non-blank record lines and
            ' sProfileData holds only those.
            While Not oAsyncFile.EOF
                sDataCount = CryptString(oAsyncFile.ReadLine, False)
                If Not sDataCount = "" Then
                    If sProfileData Is Nothing Then
                        ReDim sProfileData(0)
                    Else
                        ReDim Preserve sProfileData(UBound(sProfileData) + 1)
                    End If
                    sProfileData(i) = sDataCount
                    i = i + 1
                End If

            End While
            oAsyncFile.Close()
            'i contains the number of lines read which were not blank
            If Not i = iRecordToModify Then
                ' Example: header "5?v2.0" with four non-blank lines produces a new header
                ' "4?v2.0" followed by those four lines, with any blank lines removed.
                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While

                oAsyncFile.PrintLine(CryptString(Trim(Str(i)) & g_sProfileFileSep & "v2.0", True))
                If Not sProfileData Is Nothing Then
                    For j = 0 To UBound(sProfileData)
                        oAsyncFile.PrintLine(CryptString(sProfileData(j), True))
                    Next
                End If
                oAsyncFile.Close()
                CheckProfileFileForChange = True
            End If

            sProfileData = Nothing
            iRecordToModify = -1


            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While


            sDataCount = CryptString(oAsyncFile.ReadLine, False)
            iRecordToModify = CType(Val(sDataCount), Integer)

            'iRecordToModify will contain the number of records why do we need the number of records must be checked

            i = 0

            ' Corruption pass: a line is corrupt when it does not split into exactly
            ' m_iProfileFileParamCount pieces on "?". For example, a record with a "?" inside its
            ' description splits into 42.
            While Not oAsyncFile.EOF
                sDataCount = CryptString(oAsyncFile.ReadLine, False)
                If Not sDataCount = "" Then
                    If sProfileData Is Nothing Then
                        ReDim sProfileData(0)
                    Else
                        ReDim Preserve sProfileData(UBound(sProfileData) + 1)
                    End If
                    sProfileData(i) = sDataCount
                    'check for corruption of the record
                    'remember that the corupt records have to be checked for as the file is read
                    'and should be deleted at the end
                    If sDataCount.Split(New System.Char() {g_sProfileFileSep}).Length <> m_iProfileFileParamCount Then
                        'Corrupt record count needs to be incremented
                        If iCorruptLines Is Nothing Then
                            ReDim iCorruptLines(0)
                        Else
                            ReDim Preserve iCorruptLines(UBound(iCorruptLines) + 1)
                        End If
                        ' i counts only non-blank lines, so each stored value is a position in
                        ' sProfileData.
                        iCorruptLines(UBound(iCorruptLines)) = i
                        CheckProfileFileForChange = True
                    End If
                    i = i + 1
                End If

            End While
            oAsyncFile.Close()
            'sProfileData holds the lines read
            'iCorruptLines holds the corrupt lines
            If Not iCorruptLines Is Nothing Then
                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While

                ' The new count is the header count minus the corrupt lines, so four records with
                ' one bad line give "3?v2.0". The bad lines are left out of the rewrite below.
                oAsyncFile.PrintLine(CryptString(Trim(Str(iRecordToModify - iCorruptLines.Length) & g_sProfileFileSep & "v2.0"), True))
                For i = 0 To UBound(sProfileData)
                    bEncountered = False
                    For j = 0 To UBound(iCorruptLines)
                        If i = iCorruptLines(j) Then
                            bEncountered = True
                            Exit For
                        End If
                    Next
                    If Not bEncountered Then
                        oAsyncFile.PrintLine(CryptString(sProfileData(i), True))
                    End If
                Next

                oAsyncFile.Close()
                'once these two records are modified then assign them to nothing so that they are not used again 
            End If
            iCorruptLines = Nothing
            sProfileData = Nothing
            'internalprofilename is reused here. 
            'One more pass is required to be done on the file to correct the internal profile name in them
            iCorruptLines = Nothing
            sProfileData = Nothing

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sDataCount = CryptString(oAsyncFile.ReadLine, False)
            iRecordToModify = CType(Val(sDataCount), Integer)
            ' Last pass: reads exactly as many lines as the header states, then rewrites the file
            ' whenever that count is above zero.
            For iLoopCounter = 1 To (iRecordToModify)
                sDataCount = CryptString(oAsyncFile.ReadLine, False)
                If sProfileData Is Nothing Then
                    ReDim sProfileData(0)
                Else
                    ReDim Preserve sProfileData(UBound(sProfileData) + 1)
                End If
                sProfileData(UBound(sProfileData)) = sDataCount

            Next
            oAsyncFile.Close()

            If (iRecordToModify > 0) Then

                bFileOp = False
                While Not bFileOp
                    Try
                        iFileHandle = FreeFile()
                        oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Create)
                        bFileOp = True
                    Catch ioe As System.IO.IOException
                        bFileOp = False
                    End Try
                End While


                oAsyncFile.PrintLine(CryptString(Trim(Str(iRecordToModify) & g_sProfileFileSep & "v2.0"), True))
                For iLoopCounter = 0 To UBound(sProfileData)
                    sTempStr = sProfileData(iLoopCounter).Split(New System.Char() {g_sProfileFileSep})
                    ' Field 0 must equal the 1-based position. Lines numbered 1, 3, 4 become 1, 2,
                    ' 3 and the result is True. The other pieces are rejoined unchanged, including
                    ' the empty last piece.
                    If Val(sTempStr(0)) <> (iLoopCounter + 1) Then
                        sProfileData(iLoopCounter) = Trim(Str(iLoopCounter + 1))
                        For j = 1 To UBound(sTempStr)
                            sProfileData(iLoopCounter) = sProfileData(iLoopCounter) & g_sProfileFileSep & sTempStr(j)
                        Next
                        CheckProfileFileForChange = True
                    End If
                    oAsyncFile.PrintLine(CryptString(sProfileData(iLoopCounter), True))
                Next
                oAsyncFile.Close()
            End If

            ' The result keeps whatever the passes set; it is False when no pass changed anything.
            System.Threading.Monitor.Exit(m_oProfileLock)

            oAsyncFile.Close()
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(m_oProfileLock)
            ' Exceptions for which IsGenIOException returns True end the call with no report. The
            ' result is False unless an earlier pass had already set True.
            If modExceptionHandling.IsGenIOException(oException) Then Exit Function
            ' A closed-stream message gets the silent report with dontsendflag set; all other
            ' failures show the error form.
            If String.Compare(oException.Message, "Cannot access a closed file.") = 0 Then
                'ignore as it is an error, we can do nothing
                'if the error occured because of some other thread
                oBugReport = New frmSendError
                With oBugReport
                    .FormNameForBug = "modProfile"
                    .SubroutineNameForBug = "GetProfileList"
                    .ErrDescriptionForBug = oException.Message
                    .Errn = -1
                    .ErrStacktrace = oException.StackTrace
                    .Errp = oException.Source
                    .dontsendflag = True
                    .sendingbugreport()
                End With
                Exit Function
            End If
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "CheckProfileFileForChange"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Reads the current user's proxy from the registry "Internet Settings" key and returns the
    ''' proxy host, with the port in iPort. An empty string and port 0 mean no usable proxy. A value
    ''' containing "socks" is parsed from its socks part; any other value is parsed as host:port.
    ''' </summary>
    Public Function GetProxySettings(ByRef iPort As Integer) As String
        Dim oRegKey As Microsoft.Win32.RegistryKey
        Dim sData() As String
        Dim sData1 As String

        Try
            ReDim sData(1)
            iPort = 0
            ' If any key along this path is missing, OpenSubKey returns Nothing and the next call
            ' on it throws. The throw lands here and the function returns no proxy.
            Try
                oRegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software")
                oRegKey = oRegKey.OpenSubKey("Microsoft")
                oRegKey = oRegKey.OpenSubKey("Windows")
                oRegKey = oRegKey.OpenSubKey("CurrentVersion")
                oRegKey = oRegKey.OpenSubKey("Internet Settings")
            Catch e As Exception
                iPort = 0
                GetProxySettings = ""
                Exit Function
            End Try
            'Check if proxy is enabled or not
            'If it is not enabled then exit with null values
            If (oRegKey.GetValue("ProxyEnable") = 0) Then
                iPort = 0
                GetProxySettings = ""
                Exit Function
            End If
            'check if proxy server name is present or not
            'If it is not present then exit with null values
            If oRegKey.GetValue("ProxyServer") = "" Then
                iPort = 0
                GetProxySettings = ""
                Exit Function
            End If
            ' Without "socks", "px:8080" splits in two and gives "px" and 8080, while "px" alone
            ' gives "px" and port 0. A value with more than one ":" that contains "http" splits
            ' the same way again and so returns no proxy.
            If InStr(oRegKey.GetValue("ProxyServer"), "socks") < 1 Then
                sData = Split(oRegKey.GetValue("ProxyServer"), ":")
                If UBound(sData) = 1 Then
                    iPort = CType(Val(sData(1)), Integer)
                    GetProxySettings = sData(0)
                    Exit Function
                ElseIf UBound(sData) = 0 Then
                    iPort = 0
                    GetProxySettings = sData(0)
                    Exit Function
                ElseIf InStr(oRegKey.GetValue("ProxyServer"), "http") > 0 Then
                    sData = Split(oRegKey.GetValue("ProxyServer"), ":")
                    If UBound(sData) = 1 Then
                        iPort = CType(Val(sData(1)), Integer)
                        GetProxySettings = sData(0)
                        Exit Function
                    Else
                        iPort = 0
                        GetProxySettings = ""
                        Exit Function
                    End If
                End If
            End If
            ' Example: "http=px:80;socks=sx:1080". The text from "socks" on is "socks=sx:1080",
            ' the part after "=" is "sx:1080", and the result is "sx" with port 1080. A socks part
            ' with no ":" gives "" and takes the port from Val of that part.
            sData1 = Mid(oRegKey.GetValue("ProxyServer"), InStr(oRegKey.GetValue("ProxyServer"), "socks"))
            sData1 = Mid(sData1, InStr(sData1, "=") + 1)
            sData = sData1.Split(New System.Char() {CChar(":")})
            If UBound(sData) = 1 Then
                iPort = CType(Val(sData(1)), Integer)
                GetProxySettings = sData(0)
                Exit Function
            ElseIf UBound(sData) = 0 Then
                iPort = CType(Val(sData(0)), Integer)
                GetProxySettings = ""
                Exit Function
            End If
        Catch ex As Exception
            Dim fr As New frmSendError
            With fr
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetProxySettings"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            fr.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Unpacks field 6 into a cIgnoreList. Entries are split on "&gt;" and each entry on "&lt;"
    ''' into name, type number, path or description, and local flag. For example,
    ''' "a.tmp&lt;3&lt;x&lt;1" gives an EXTENSION entry marked local. An entry with fewer than four
    ''' parts makes the indexing throw, which shows the error form and returns Nothing.
    ''' </summary>
    Public Function GetIgnoreList(ByVal sIgnoreString As String) As cIgnoreList
        Dim i As Integer
        Dim sIgnoreFields() As String
        Dim udtGetIgnoreRec As udtIgnoreRec
        Dim oIgnoreList As cIgnoreList
        Dim sTempRec() As String
        Dim oBugReport As frmSendError

        Try

            oIgnoreList = New cIgnoreList

            ' VB's = treats "" and Nothing as equal, so an empty field also returns Nothing here
            ' rather than an empty list.
            If sIgnoreString = Nothing Then Return Nothing

            sTempRec = sIgnoreString.Split(New Char() {CChar(">")})

            For i = LBound(sTempRec) To UBound(sTempRec)
                sIgnoreFields = sTempRec(i).Split(New Char() {CChar("<")})
                udtGetIgnoreRec.m_sName = sIgnoreFields(0)
                ' The type is compared through Val, so "3" and " 3" both give EXTENSION.
                If Val(sIgnoreFields(1)) = IgnoreType.EXTENSION Then
                    udtGetIgnoreRec.m_iType = IgnoreType.EXTENSION
                ElseIf Val(sIgnoreFields(1)) = IgnoreType.FILE Then
                    udtGetIgnoreRec.m_iType = IgnoreType.FILE
                ElseIf Val(sIgnoreFields(1)) = IgnoreType.FOLDER Then
                    udtGetIgnoreRec.m_iType = IgnoreType.FOLDER
                End If
                udtGetIgnoreRec.m_sPathOrDesc = sIgnoreFields(2)
                ' The entry is local only when the fourth part reads as 1; "0" or any other text
                ' gives False.
                If Val(sIgnoreFields(3)) = 1 Then
                    udtGetIgnoreRec.m_bIsLocal = True
                Else
                    udtGetIgnoreRec.m_bIsLocal = False
                End If
                oIgnoreList.Add(udtGetIgnoreRec)
            Next
            Return oIgnoreList

        Catch oException As Exception
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetIgnoreList"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Packs a cIgnoreList into the field-6 format, with "&gt;" between entries and "&lt;" between
    ''' their parts; two entries give e.g. "a.tmp&lt;3&lt;x&lt;1&gt;logs&lt;2&lt;y&lt;0". Items are
    ''' taken from index 1 to Count. Nothing or an empty list gives Nothing, which is written as an
    ''' empty field.
    ''' </summary>
    Public Function GetIgnoreString(ByVal oIgnoreList As cIgnoreList) As String
        Dim i As Integer
        Dim sIgnore As String
        Dim sTemp As String
        Dim udtIgnoreRec As udtIgnoreRec
        Dim oBugReport As frmSendError

        Try
            sTemp = Nothing
            If oIgnoreList Is Nothing Then Return Nothing

            For i = 1 To oIgnoreList.Count
                udtIgnoreRec = oIgnoreList.Item(i)
                sIgnore = udtIgnoreRec.m_sName & "<"
                ' Str puts a space before the enum number, and Trim removes it so the part reads
                ' "3" rather than " 3".
                sIgnore = sIgnore & Trim(Str(oIgnoreList.Item(i).m_iType)) & "<"
                sIgnore = sIgnore & oIgnoreList.Item(i).m_sPathOrDesc & "<"
                If oIgnoreList.Item(i).m_bIsLocal Then
                    sIgnore = sIgnore & "1"
                Else
                    sIgnore = sIgnore & "0"
                End If
                ' sTemp is Nothing only before the first entry, so ">" goes between entries but
                ' never in front of the first one.
                If sTemp = Nothing Then
                    sTemp = sIgnore
                Else
                    sTemp = sTemp & ">" & sIgnore
                End If
            Next
            Return sTemp

        Catch oException As Exception
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetIgnoreString"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Reads every record into a 0-based array in file order, so index 0 is record 1, with the
    ''' fields that ProfileRead sets. Returns Nothing when the file has no records, or when
    ''' CheckProfileFileForChange created or repaired it.
    ''' </summary>
    Public Function GetAllProfileRecords() As udtProfileRec()
        Dim iFileHandle As Short
        Dim i As Short
        Dim udtProxySettings As udtConnectionDetails
        Dim sProfileData As String
        Dim sProfileRecords() As String
        Dim sProfileRecord() As String
        Dim udtProfileReturn, udtProfiles() As udtProfileRec

        Dim bFileOp As Boolean
        Dim oAsyncFile As New cAsyncFile
        Dim oBugReport As frmSendError

        Try
            ' When the file was just created or repaired, the result is Nothing even if it holds
            ' records.
            If CheckProfileFileForChange() Then Return Nothing

            ' Read once before the loop, so every returned record carries the same proxy and
            ' dial-up values.
            udtProxySettings = GetRegConnDetails()

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sProfileData = CryptString(oAsyncFile.ReadLine, False)
            ' The loop bound comes from the header through Val, so "3?v2.0" makes it read three
            ' record lines.
            For i = 1 To CType(Val(sProfileData), Integer)
                sProfileData = CryptString(oAsyncFile.ReadLine, False)
                sProfileRecords = Split(sProfileData, g_sProfileFileSep)
                udtProfileReturn.m_sProfileName = sProfileRecords(1)

                'incase the profile name inlcudes bracket in which case the first record will be
                'present
                sProfileRecord = Split(sProfileRecords(1), "(")
                If UBound(sProfileRecord) = 0 Then
                    udtProfileReturn.m_sHostName = sProfileRecords(1)
                Else
                    udtProfileReturn.m_sHostName = sProfileRecord(0)
                End If
                udtProfileReturn.m_sUserName = sProfileRecords(2)
                udtProfileReturn.m_sPassWord = sProfileRecords(3)
                udtProfileReturn.m_sLocalFolder = sProfileRecords(4)
                udtProfileReturn.m_sRemoteFolder = sProfileRecords(5)
                udtProfileReturn.m_oIgnoreList = GetIgnoreList(sProfileRecords(6))
                udtProfileReturn.m_iProxyType = udtProxySettings.m_iProxyType
                udtProfileReturn.m_sProxyName = udtProxySettings.m_sProxyName
                udtProfileReturn.m_iProxyPort = udtProxySettings.m_iProxyPort
                udtProfileReturn.m_bUseAunthentication = udtProxySettings.m_bUseAunthentication
                udtProfileReturn.m_sLoginName = udtProxySettings.m_sLoginName
                udtProfileReturn.m_sLoginPassWord = udtProxySettings.m_sLoginPassWord
                udtProfileReturn.m_sDialUpConnectionName = udtProxySettings.m_sDialUpConnectionName
                udtProfileReturn.m_bAutoDialUp = udtProxySettings.m_bAutoDialUp
                udtProfileReturn.m_iServerPort = CType(Val(Trim(sProfileRecords(15))), Integer)
                udtProfileReturn.m_iOperTimeout = CType(Val(Trim(sProfileRecords(16))), Short)
                udtProfileReturn.m_iDataTimeout = CType(Val(Trim(sProfileRecords(17))), Short)
                udtProfileReturn.m_iLoginRetries = CType(Val(Trim(sProfileRecords(18))), Short)
                If sProfileRecords(19) = "1" Then
                    udtProfileReturn.m_bResumeDownload = True
                Else
                    udtProfileReturn.m_bResumeDownload = False
                End If
                If sProfileRecords(20) = "1" Then
                    udtProfileReturn.m_bResumeUpload = True
                Else
                    udtProfileReturn.m_bResumeUpload = False
                End If
                If sProfileRecords(21) = "1" Then
                    udtProfileReturn.m_bSafeTransfer = True
                Else
                    udtProfileReturn.m_bSafeTransfer = False
                End If
                udtProfileReturn.m_iRfnp = CType(Val(Trim(sProfileRecords(22))), Short)
                udtProfileReturn.m_iLfnp = CType(Val(Trim(sProfileRecords(23))), Short)
                udtProfileReturn.m_iLfoldernp = CType(Val(Trim(sProfileRecords(24))), Short)
                udtProfileReturn.m_iRfoldernp = CType(Val(Trim(sProfileRecords(25))), Short)
                If sProfileRecords(26) = "1" Then
                    udtProfileReturn.m_bInclSubFol = True
                Else
                    udtProfileReturn.m_bInclSubFol = False
                End If
                If sProfileRecords(27) = "1" Then
                    udtProfileReturn.m_bActive = True
                Else
                    udtProfileReturn.m_bActive = False
                End If
                If sProfileRecords(28) = "1" Then
                    udtProfileReturn.m_bRemoteCache = True
                Else
                    udtProfileReturn.m_bRemoteCache = False
                End If
                udtProfileReturn.m_iCacheExpiry = CType(Val(sProfileRecords(29)), Integer)
                udtProfileReturn.m_sProfileDesc = sProfileRecords(30)
                udtProfileReturn.m_oIncludeList = GetIncludeList(sProfileRecords(31))
                udtProfileReturn.m_iLfNewer = CType(Val(Trim(sProfileRecords(32))), Short)
                udtProfileReturn.m_iRfNewer = CType(Val(Trim(sProfileRecords(33))), Short)
                udtProfileReturn.m_bChangeModificationTimeAfterUpload = (Val(Trim(sProfileRecords(34))) = 1)
                udtProfileReturn.m_ilsize = CType(Val(Trim(sProfileRecords(35))), Short)
                udtProfileReturn.m_irsize = CType(Val(Trim(sProfileRecords(36))), Short)
                udtProfileReturn.m_actionrule = CType(Val(Trim(sProfileRecords(37))), Short)
                udtProfileReturn.m_iTimeZonetype = CType(Val(Trim(sProfileRecords(38))), Integer)

                udtProfileReturn.m_iTimeZoneDifference = CType(Val(Trim(sProfileRecords(39))), Integer)
                ' The array grows by one slot per record, so record n ends at index n-1.
                If udtProfiles Is Nothing Then
                    ReDim udtProfiles(0)
                Else
                    If UBound(udtProfiles) = 0 Then
                        ReDim Preserve udtProfiles(1)
                    Else
                        ReDim Preserve udtProfiles(UBound(udtProfiles) + 1)
                    End If
                End If
                ' udtProfileReturn is a structure, so this assignment stores a copy; refilling it
                ' for the next line does not change entries already stored.
                udtProfiles(UBound(udtProfiles)) = udtProfileReturn
            Next
            oAsyncFile.Close()

            System.Threading.Monitor.Exit(oAsyncFile)
            Return udtProfiles
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetAllProfileRecords"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

    'Function to get profile name for corresponding profile descriptiion
    Public Function GetProfileNameForDesc(ByVal sProfileDescription As String) As String
        ' Reads the table built by BuildProfRedirectHash. An unknown description gives Nothing,
        ' and the call throws if the table has never been built.
        Return CType(gProfDescToName.Item(sProfileDescription), String)
    End Function

    'Function to get all profile records folders
    Public Function GetLocalFolder() As String()
        Dim sProfileData As String
        Dim iFileHandle As Short
        Dim i As Short
        Dim sProfileList() As String
        Dim iProfileCount As Short
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileDetails() As String
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError

        Try

            ' Same reading pattern as GetProfileList, but index i holds field 4, the local folder
            ' of line i, and index 0 stays empty.
            iProfileCount = GetProfilesCount()

            If iProfileCount = 0 Then
                ReDim sProfileList(0)
            Else
                ReDim sProfileList(iProfileCount)
            End If

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sProfileData = CryptString(oAsyncFile.ReadLine, False)

            For i = 1 To iProfileCount
                sProfileData = CryptString(oAsyncFile.ReadLine, False)
                sProfileDetails = Split(sProfileData, g_sProfileFileSep)
                ' Field 4 is the local folder, stored as given when the profile was saved.
                sProfileList(i) = sProfileDetails(4)
            Next
            oAsyncFile.Close()

            System.Threading.Monitor.Exit(oAsyncFile)
            Return sProfileList
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetLocalFolder"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try

    End Function

    'Function to get all profile records folders
    Public Function GetRemoteFolder() As String()
        Dim sProfileData As String
        Dim iFileHandle As Short
        Dim i As Short
        Dim sProfileList() As String
        Dim iProfileCount As Short
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileDetails() As String
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError

        Try

            ' Same pattern as GetLocalFolder, but index i holds field 5, the remote folder of line
            ' i.
            iProfileCount = GetProfilesCount()

            If iProfileCount = 0 Then
                ReDim sProfileList(0)
            Else
                ReDim sProfileList(iProfileCount)
            End If

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sProfileData = CryptString(oAsyncFile.ReadLine, False)

            For i = 1 To iProfileCount
                sProfileData = CryptString(oAsyncFile.ReadLine, False)
                sProfileDetails = Split(sProfileData, g_sProfileFileSep)
                sProfileList(i) = sProfileDetails(5)
            Next
            oAsyncFile.Close()

            System.Threading.Monitor.Exit(oAsyncFile)
            Return sProfileList

        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetRemoteFolder"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try

    End Function

    'Function to get profile desc for corresponding profile name
    Public Function GetProfileDescForName(ByVal sProfileName As String) As String
        ' Reads the table built by BuildProfRedirectHash. An unknown name gives Nothing, and the
        ' call throws if the table has never been built.
        Return CType(gProfNameToDesc.Item(sProfileName), String)
    End Function

    ''' <summary>
    ''' Returns the descriptions from field 30, with index i for record line i and index 0 empty. It
    ''' reads the file as the header states, without calling CheckProfileFileForChange.
    ''' </summary>
    Public Function GetProfileDescList() As String()
        Dim sProfileData As String
        Dim iFileHandle As Short
        Dim i As Short
        Dim sProfileList() As String
        Dim iProfileCount As Short
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileDetails() As String
        Dim bFileOp As Boolean
        Dim oBugReport As frmSendError

        Try

            iProfileCount = GetProfilesCount()

            If iProfileCount = 0 Then
                ReDim sProfileList(0)
            Else
                ReDim sProfileList(iProfileCount)
            End If

            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    iFileHandle = FreeFile()
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sProfileData = CryptString(oAsyncFile.ReadLine(), False)

            For i = 1 To iProfileCount
                sProfileData = CryptString(oAsyncFile.ReadLine(), False)
                sProfileDetails = Split(sProfileData, g_sProfileFileSep)
                sProfileList(i) = sProfileDetails(30)
            Next
            oAsyncFile.Close()


            System.Threading.Monitor.Exit(oAsyncFile)
            Return sProfileList

        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Function
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetProfileDescList"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Replaces both lookup tables with new ones and fills them from every record, mapping
    ''' "user@host" to description and back. Hashtable.Add throws on a repeated key, so two records
    ''' with the same description or the same name stop the fill and show the error form. The tables
    ''' then hold only the records read before that one.
    ''' </summary>
    Public Sub BuildProfRedirectHash()
        gProfNameToDesc = New Hashtable
        gProfDescToName = New Hashtable
        Dim oAsyncFile As New cAsyncFile
        Dim sProfileData As String
        Dim iProfileCount As Integer
        Dim i As Integer
        Dim bFileOp As Boolean
        Dim sProfileName As String
        Dim sProfileDesc As String
        Dim sProfileDetails() As String
        Dim oBugReport As frmSendError

        Try
            ' The count is read before the file is opened, and the loop reads exactly that many
            ' record lines after the header.
            iProfileCount = GetProfilesCount()
            System.Threading.Monitor.Enter(oAsyncFile)

            bFileOp = False
            While Not bFileOp
                Try
                    oAsyncFile.Open(g_sProfileFileName, IO.FileMode.Open)
                    bFileOp = True
                Catch ioe As System.IO.IOException
                    bFileOp = False
                End Try
            End While

            sProfileData = CryptString(oAsyncFile.ReadLine(), False)

            For i = 1 To iProfileCount
                sProfileData = CryptString(oAsyncFile.ReadLine(), False)
                sProfileDetails = Split(sProfileData, g_sProfileFileSep)
                ' Same "user@host" form as GetProfileList, with the host keeping any "(nnn)"
                ' suffix.
                sProfileName = sProfileDetails(2) & "@" & sProfileDetails(1)
                sProfileDesc = sProfileDetails(30)
                gProfDescToName.Add(sProfileDesc, sProfileName)
                gProfNameToDesc.Add(sProfileName, sProfileDesc)
            Next
            oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
        Catch oThreadException As Threading.ThreadAbortException
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            Exit Sub
        Catch oException As Exception
            If Not oAsyncFile Is Nothing Then oAsyncFile.Close()
            System.Threading.Monitor.Exit(oAsyncFile)
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "BuildProfRedirectHash"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Same packing as GetIgnoreString, applied to a cIncludeList whose items are read into a
    ''' udtIgnoreRec; the result is stored as field 31. Nothing or an empty list gives Nothing,
    ''' which is written as an empty field.
    ''' </summary>
    Public Function GetIncludeString(ByVal IncludeList As cIncludeList) As String
        Dim i As Integer
        Dim sIgnore As String
        Dim sTemp As String
        Dim udtIgnoreRec As udtIgnoreRec
        Dim oBugReport As frmSendError
        Try
            sTemp = Nothing
            If IncludeList Is Nothing Then Return Nothing

            For i = 1 To IncludeList.Count
                udtIgnoreRec = IncludeList.Item(i)
                sIgnore = udtIgnoreRec.m_sName & "<"
                sIgnore = sIgnore & Trim(Str((IncludeList.Item(i).m_iType))) & "<"
                sIgnore = sIgnore & IncludeList.Item(i).m_sPathOrDesc & "<"
                If IncludeList.Item(i).m_bIsLocal Then
                    sIgnore = sIgnore & "1"
                Else
                    sIgnore = sIgnore & "0"
                End If

                ' sTemp is Nothing only before the first entry, so ">" separates entries without
                ' leading the string.
                If sTemp = Nothing Then
                    sTemp = sIgnore
                Else
                    sTemp = sTemp & ">" & sIgnore
                End If
            Next
            Return sTemp
        Catch oException As Exception
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetIncludeString"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Parses the include field the same way as GetIgnoreList, with the same IgnoreType
    ''' values FILE, FOLDER and EXTENSION, and an empty field again returns Nothing.
    ''' </summary>
    Public Function GetIncludeList(ByVal sIncludeString As String) As cIncludeList
        Dim i As Integer
        Dim sIncludeFields() As String
        Dim udtGetIgnoreRec As udtIgnoreRec
        Dim oIncludeList As cIncludeList
        Dim sTempRec() As String
        Dim oBugReport As frmSendError

        Try

            oIncludeList = New cIncludeList

            If sIncludeString = Nothing Then Return Nothing

            sTempRec = sIncludeString.Split(New Char() {CChar(">")})

            For i = LBound(sTempRec) To UBound(sTempRec)
                sIncludeFields = sTempRec(i).Split(New Char() {CChar("<")})
                udtGetIgnoreRec.m_sName = sIncludeFields(0)
                If Val(sIncludeFields(1)) = IgnoreType.EXTENSION Then
                    udtGetIgnoreRec.m_iType = IgnoreType.EXTENSION
                ElseIf Val(sIncludeFields(1)) = IgnoreType.FILE Then
                    udtGetIgnoreRec.m_iType = IgnoreType.FILE
                ElseIf Val(sIncludeFields(1)) = IgnoreType.FOLDER Then
                    udtGetIgnoreRec.m_iType = IgnoreType.FOLDER
                End If
                udtGetIgnoreRec.m_sPathOrDesc = sIncludeFields(2)
                ' The entry is local only when the fourth part reads as 1, as in GetIgnoreList.
                If Val(sIncludeFields(3)) = 1 Then
                    udtGetIgnoreRec.m_bIsLocal = True
                Else
                    udtGetIgnoreRec.m_bIsLocal = False
                End If
                oIncludeList.Add(udtGetIgnoreRec)
            Next
            Return oIncludeList

        Catch oException As Exception
            oBugReport = New frmSendError
            With oBugReport
                .FormNameForBug = "modProfile"
                .SubroutineNameForBug = "GetIncludeList"
                .ErrDescriptionForBug = oException.Message
                .Errn = -1
                .ErrStacktrace = oException.StackTrace
                .Errp = oException.Source
            End With
            oBugReport.ShowDialog()
        End Try
    End Function

End Module

''' <summary>
''' Kind of profile that the properties form is opened for. 0 is quick connect, whose form has no
''' action rules tab, and 1 is automated transfer.
''' </summary>
Public Enum ProfType
    QuickConnectProfile = 0
    AutomationProfile = 1
End Enum
End Namespace
