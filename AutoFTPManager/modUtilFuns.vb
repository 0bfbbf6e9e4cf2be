' Provides shared helpers for start-up and settings. It creates the working folders and seed data
' files under the application folder. It reads and writes preferences, connection details, general
' settings, column widths and message choices under the current user's registry. It writes
' per-profile error logs that can be merged and opened in Notepad. Preference reads map the enum
' to a value name through GetKeyString and, when that value is missing, write a default through
' RestoreToDefaultAppValue and SetAppKeyValue before reading it back. Most routines catch their
' own exceptions, show frmSendError modally and then return their result type's default value, so
' callers see Nothing, 0 or False instead of an exception.
Option Explicit On 

imports System.Runtime.InteropServices

Imports Microsoft.Win32
Imports System.IO
Imports AutoFTPManager.AFM_Message.AFM_Messages
Imports AutoFTPManager.Ras
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.modFTPDecl
Imports IxsaZo

Namespace AutoFTPManager
Module modUtilFuns

    ' Miscellaneous Function

    Public Enum Features
        ''' <summary>
        ''' Members of Features are what callers pass to CheckForEvaluationExpire; with no explicit
        ''' values they number from 0 (PROFILE) to 7 (CLEANUP).
        ''' </summary>
        PROFILE
        FILEASSOCIATIONS
        SCHEDULER
        FILESPREVIEW
        FILESCOMPARATOR
        SYNCHRONIZATION
        BACKUP
        CLEANUP
    End Enum

    Private g_iProfileWizardCnt As Integer
    Private g_iFileAssociationsCnt As Integer
    Private g_iSchedulerCnt As Integer
    Private g_iFilesCompareCnt As Integer
    Private g_iFilesPreviewCnt As Integer
    Private g_iSynchronizationCnt As Integer
    Private g_iBackupCnt As Integer
    Private g_iCleanupCnt As Integer

#Region " FileOperations "


    ''' <summary>
    ''' Returns the text after the last sSeparator. Example: "C:\a\b.txt" with "\" gives "b.txt".
    ''' With no separator the whole string comes back. On failure the dialog is shown and Nothing is
    ''' returned. Without a separator argument the local "\" is used.
    ''' </summary>
    Public Function GetFileTitle(ByVal sFileName As String, Optional ByVal sSeparator As String = "\") As String

        Try
            Dim sResult As String
            Dim iCount As Short

            Dim sSplitChar() As String
            Dim sString As String

            ' With a trailing separator, as in "C:\a\", Split leaves an empty last element, so the
            ' result is an empty string rather than "a".
            sSplitChar = Split(sFileName, sSeparator)

            For iCount = LBound(sSplitChar) To UBound(sSplitChar) - 1

                If iCount <> LBound(sSplitChar) Then sString = sString & sSeparator
                sString = sString & sSplitChar(iCount)

            Next

            sResult = sSplitChar(UBound(sSplitChar))
            GetFileTitle = sResult


        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetFileTitle"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns everything before the last sSeparator by splitting the input and rejoining every
    ''' part except the last, for example "C:\a\b.txt" with "\" gives "C:\a". Unlike GetFileTitle,
    ''' the separator has no default and must be passed.
    ''' </summary>
    Public Function GetParentFolder(ByVal sFileName As String, ByVal sSeparator As String) As String

        Try
            Dim sResult As String
            Dim iCount As Short

            Dim sSplitChar() As String
            Dim sString As String

            sSplitChar = Split(sFileName, sSeparator)

            ' With no separator in the input the split has one part, so the loop runs from 0 to -1
            ' and does not execute, sString stays Nothing, and Nothing is returned.
            For iCount = LBound(sSplitChar) To UBound(sSplitChar) - 1

                ' The separator goes before every part except the first, so the parts "C:", "a",
                ' "b.txt" build "C:" and then "C:\a". An input that starts with the separator,
                ' such as "\x", has an empty first part and returns an empty string.
                If iCount <> LBound(sSplitChar) Then sString = sString & sSeparator
                sString = sString & sSplitChar(iCount)

            Next

            GetParentFolder = sString

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetParentFolder"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    'This function will check for the profile.wum file
    'If it does not exist it will create one.
    'It will check for the Task.wum file and will create one if does not exist.
    'It will store all the filenames in module variables
    Public Sub SetFileNames()
        Dim iFileNum As Integer
        Try

            ' The Data, ErrorLog and SynchFile folders and the Data\Cache folder are created
            ' before any file is written, because all three seed files below live in Data.
            If System.IO.Directory.Exists(Application.StartupPath() & "\Data") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\Data")

            If System.IO.Directory.Exists(Application.StartupPath() & "\ErrorLog") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\ErrorLog")

            If System.IO.Directory.Exists(Application.StartupPath() & "\SynchFile") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\SynchFile")

            ' g_sCleanUpCaheDir is also assigned in IsPermissionSetForFileFolder with the same
            ' value, so either routine leaves the same cache path set.
            g_sCleanUpCaheDir = Application.StartupPath() & "\Data\Cache"
            If System.IO.Directory.Exists(g_sCleanUpCaheDir) = False Then System.IO.Directory.CreateDirectory(g_sCleanUpCaheDir)

            g_sProfileFileName = Application.StartupPath() & "\Data\Profiles.WUM"

            ' An existing profile file is handed to CProfileUpdate.modifyprofile before the
            ' seeding below, so a file that this call creates fresh is not passed through it on
            ' the same run.
            If System.IO.File.Exists(g_sProfileFileName) Then
                Dim prfupdt As New CProfileUpdate()
                prfupdt.modifyprofile(g_sProfileFileName)
            End If

            ' backupinfo.bkf in the application folder is converted into Data\Task.WUM before the
            ' Task file's existence check. When the conversion writes that file, the one-line seed
            ' below is skipped and does not overwrite it.
            If System.IO.File.Exists(Application.StartupPath() & "\backupinfo.bkf") Then
                Dim bkpconv As New CBackupconverter
                bkpconv.convertbackupfile(Application.StartupPath() & "\backupinfo.bkf", Application.StartupPath() & "\Data\Task.WUM")
            End If

            If System.IO.File.Exists(g_sProfileFileName) = False Then
                ' A missing profile file is created with a single line, "0" encrypted through
                ' CryptString. FreeFile supplies an unused file number for the FileOpen, PrintLine
                ' and FileClose sequence.
                iFileNum = FreeFile()
                FileOpen(iFileNum, g_sProfileFileName, OpenMode.Output)
                PrintLine(iFileNum, CryptString("0", True))
                FileClose(iFileNum)
            End If

            g_sTaskFileName = Application.StartupPath() & "\Data\Task.WUM"
            ' Task.WUM gets the same encrypted "0" seed line only when neither an earlier run nor
            ' the backup conversion above produced it.
            If System.IO.File.Exists(g_sTaskFileName) = False Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, g_sTaskFileName, OpenMode.Output)
                PrintLine(iFileNum, CryptString("0", True))
                FileClose(iFileNum)
            End If

            Dim scd As cScheduledTask
            ' Once the seeding has succeeded the Task file exists. Both passes below then run on
            ' every successful call, first cScheduledTask.ConvertTaskFile and then
            ' IxsaZo.cScheduledTask.RemoveTasksForCleanup, in that order.
            If System.IO.File.Exists(g_sTaskFileName) Then
                scd = New cScheduledTask
                scd.ConvertTaskFile(g_sTaskFileName)
            End If

            If System.IO.File.Exists(g_sTaskFileName) Then
                Dim ObjConvBkFile As New IxsaZo.cScheduledTask
                ObjConvBkFile.RemoveTasksForCleanup(g_sTaskFileName)
            End If

            g_sFileAssocFileName = Application.StartupPath() & "\Data\FileAssoc.WUM"
            ' The file-association seed starts with a count line, "3", followed by three records,
            ' each encrypted on its own line. A record has seven '?'-separated fields: an index
            ' from 1 to 3, a description, a comma-separated list of wildcard patterns, and four
            ' numeric fields written as they stand.
            If System.IO.File.Exists(g_sFileAssocFileName) = False Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, g_sFileAssocFileName, OpenMode.Output)
                PrintLine(iFileNum, CryptString("3", True)) ' 3 File extension Right now
                PrintLine(iFileNum, CryptString("1" & "?" & "Image files" & "?" & "*.jpeg" & "?" & "0" & "?" & "0" & "?" & "1" & "?" & "644", True))
                PrintLine(iFileNum, CryptString("2" & "?" & "Web documents" & "?" & "*.aspx,*.html" & "?" & "0" & "?" & "1" & "?" & "1" & "?" & "644", True))
                PrintLine(iFileNum, CryptString("3" & "?" & "Video and audio files" & "?" & "*.wma,*.mpeg" & "?" & "0" & "?" & "0" & "?" & "1" & "?" & "644", True))
                FileClose(iFileNum)
            End If

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "SetFileNames"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub


#End Region

#Region " Misc Functions "

    ''' <summary>
    ''' Relative path under HKEY_CURRENT_USER for the values handled by SetAppKeyValue,
    ''' GetAppKeyValue and GetAppKeyValueForLoginRetry. The connection, general, column and message
    ''' routines use their own fixed subkeys instead.
    ''' </summary>
    Public m_sRegPath As String = "Software\Auto FTP Manager\Preferences"
    Public m_sRegAutoNavigation As String = "Automatic Navigation"
    Public m_sTransferMode As String = "Transfer Mode"
    Public m_sConflictWarning As String = "Conflict Warning"
    Public m_sShowAtStartup As String = "Show At Startup"


    ''' <summary>
    ''' Creates a new cEncryption object and uses the constant 40, which every Encrypt and Decrypt
    ''' call in this module passes; encrypt True encrypts and False decrypts. Unlike most routines
    ''' here it shows no dialog and passes any exception on to the caller.
    ''' </summary>
    Public Function CryptString(ByVal txtString As String, ByVal encrypt As Boolean) As String
        Try
            Dim crpt As New cEncryption
            Dim cryptedString As String
            cryptedString = txtString
            If encrypt Then
                Return crpt.Encrypt(txtString, 40)
            Else
                Return crpt.Decrypt(txtString, 40)
            End If
        Catch excep As Exception
            Throw excep
        End Try
    End Function

    ''' <summary>
    ''' Resolves sHostName with Dns.Resolve and returns the first entry of its address list in its
    ''' usual text form. The endpoint built on port 80 only carries that address, so the port has no
    ''' effect on the returned string. An unknown host raises inside the Try, so the dialog is shown
    ''' and Nothing is returned.
    ''' </summary>
    Public Function GetIPAddressFromHostName(ByVal sHostName As String) As String


        Try

            Dim hostIPAddress As System.Net.IPAddress = System.Net.Dns.Resolve(sHostName).AddressList(0)

            Dim remoteEndPoint As System.Net.EndPoint
            Dim hostEndPoint As System.Net.IPEndPoint = New System.Net.IPEndPoint(hostIPAddress, 80)
            remoteEndPoint = hostEndPoint

            GetIPAddressFromHostName = hostEndPoint.Address.ToString

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetIPAddressFromHostName"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

#End Region

#Region " Registry Functions "

    'Valid Keys and Values
    'NewsLetter --> numeric
    'EnableScheduler --> numeric
    'ShowTutAtStartUp --> numeric

    'server related values
    'Data Related Data
    'Window Related data

    Enum AFMRegData
        ''' <summary>
        ''' GetKeyString maps each member to its registry value name; with no explicit values the
        ''' members number from 0 (NEWSLETTER) to 11 (LOGINRETRY).
        ''' </summary>
        NEWSLETTER
        ENABLE_SCHEDULER
        SHOWTUTORIAL
        PFC
        QUICKSTART
        NEWSLETTERCOUNT
        LEFT
        TOP
        WIDTH
        HEIGHT
        TIMEOUT
        LOGINRETRY
    End Enum

    ''' <summary>
    ''' Writes iValue under the value name from GetKeyString, opening the preference key for writing
    ''' or creating it on first use. An Integer is stored as a DWORD, which GetAppKeyValue reads
    ''' back through CInt. A value outside AFMRegData makes GetKeyString return Nothing, and
    ''' SetValue with a null name writes the key's default value.
    ''' </summary>
    Public Function SetAppKeyValue(ByVal iKey As AFMRegData, ByVal iValue As Integer)
        Try

            Dim sKeyName As String
            Dim regSaveDir As RegistryKey

            sKeyName = GetKeyString(iKey)

            regSaveDir = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)

            If regSaveDir Is Nothing Then

                regSaveDir = Registry.CurrentUser.CreateSubKey(m_sRegPath)

            End If

            regSaveDir.SetValue(sKeyName, iValue)
            regSaveDir.Close()

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "SetAppKeyValue"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Reads an integer preference and writes its default first when the value name is absent, so
    ''' the first read of a preference also creates it. The name search uses = under the default
    ''' binary comparison, so the case of the name must match exactly.
    ''' </summary>
    Public Function GetAppKeyValue(ByVal iKey As AFMRegData) As Integer

        Try
            Dim iCount As Integer
            Dim bFound As Boolean
            Dim regSaveDir As RegistryKey
            Dim sKeyDataNames() As String
            Dim sKeyName As String

            sKeyName = GetKeyString(iKey)


            regSaveDir = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)

            If regSaveDir Is Nothing Then

                regSaveDir = Registry.CurrentUser.CreateSubKey(m_sRegPath)

            End If

            bFound = False
            sKeyDataNames = regSaveDir.GetValueNames

            If sKeyDataNames Is Nothing Then
                RestoreToDefaultAllAppValues()
            Else
                ' GetValueNames gives an empty array for a key with no values. The loop then runs
                ' from 0 to -1, bFound stays False, and only the requested key gets its default.
                For iCount = LBound(sKeyDataNames) To UBound(sKeyDataNames)
                    If sKeyName = sKeyDataNames(iCount) Then
                        bFound = True
                        Exit For
                    End If
                Next

                ' Only keys that have a case in RestoreToDefaultAppValue receive a default. For
                ' TIMEOUT and LOGINRETRY nothing is written, GetValue returns Nothing, and CInt
                ' turns that into 0.
                If bFound = False Then
                    RestoreToDefaultAppValue(iKey)
                End If
            End If

            ' The default is written through another handle: reopen the key so that it is read.
            regSaveDir = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
            ' Example: on a fresh user profile ENABLE_SCHEDULER is missing, so 1 is written and
            ' this line returns 1; later reads find the stored value directly.
            GetAppKeyValue = CInt(regSaveDir.GetValue(sKeyName))

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetAppKeyValue"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Reads a preference the same way as GetAppKeyValue but never writes a default. A missing
    ''' value name or an empty key returns -1, so callers can tell an unset value from a stored one.
    ''' Example: with LOGINRETRY never saved the result is -1, and after SetAppKeyValue(LOGINRETRY,
    ''' 3) it is 3.
    ''' </summary>
    Public Function GetAppKeyValueForLoginRetry(ByVal iKey As AFMRegData) As Integer

        Try
            Dim iCount As Integer
            Dim bFound As Boolean
            Dim regSaveDir As RegistryKey
            Dim sKeyDataNames() As String
            Dim sKeyName As String

            sKeyName = GetKeyString(iKey)


            regSaveDir = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)

            If regSaveDir Is Nothing Then

                regSaveDir = Registry.CurrentUser.CreateSubKey(m_sRegPath)

            End If

            bFound = False
            sKeyDataNames = regSaveDir.GetValueNames

            If sKeyDataNames Is Nothing Then

                GetAppKeyValueForLoginRetry = -1
            Else
                For iCount = LBound(sKeyDataNames) To UBound(sKeyDataNames)
                    If sKeyName = sKeyDataNames(iCount) Then
                        bFound = True
                        Exit For
                    End If
                Next

                If bFound = False Then

                    GetAppKeyValueForLoginRetry = -1
                Else
                    GetAppKeyValueForLoginRetry = CInt(regSaveDir.GetValue(sKeyName))
                End If
            End If


        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetAppKeyValue"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Nine of the twelve names repeat the member name in capitals. NewsLetter, EnableScheduler and
    ''' ShowTutAtStartUp use their own spellings. Changing any string here changes which stored
    ''' registry value is read and written.
    ''' </summary>
    Private Function GetKeyString(ByVal iKey As AFMRegData) As String

        Try
            Select Case iKey

                Case AFMRegData.NEWSLETTER
                    GetKeyString = "NewsLetter"
                Case AFMRegData.ENABLE_SCHEDULER
                    GetKeyString = "EnableScheduler"
                Case AFMRegData.SHOWTUTORIAL
                    GetKeyString = "ShowTutAtStartUp"
                Case AFMRegData.PFC
                    GetKeyString = "PFC"
                Case AFMRegData.QUICKSTART
                    GetKeyString = "QUICKSTART"
                Case AFMRegData.NEWSLETTERCOUNT
                    GetKeyString = "NEWSLETTERCOUNT"
                Case AFMRegData.LEFT
                    GetKeyString = "LEFT"
                Case AFMRegData.TOP
                    GetKeyString = "TOP"
                Case AFMRegData.WIDTH
                    GetKeyString = "WIDTH"
                Case AFMRegData.HEIGHT
                    GetKeyString = "HEIGHT"
                Case AFMRegData.TIMEOUT
                    GetKeyString = "TIMEOUT"
                Case AFMRegData.LOGINRETRY
                    GetKeyString = "LOGINRETRY"
                ' An out-of-range value such as CType(12, AFMRegData) returns Nothing, which
                ' SetAppKeyValue and GetValue then treat as the key's default value.
                Case Else
                    GetKeyString = Nothing
            End Select

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "GetKeyString"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Writes defaults for ten of the twelve AFMRegData members through RestoreToDefaultAppValue;
    ''' TIMEOUT and LOGINRETRY are not in this list. Each call opens and closes the key separately
    ''' through SetAppKeyValue.
    ''' </summary>
    Private Sub RestoreToDefaultAllAppValues()

        Try
            RestoreToDefaultAppValue(AFMRegData.NEWSLETTER)
            RestoreToDefaultAppValue(AFMRegData.ENABLE_SCHEDULER)
            RestoreToDefaultAppValue(AFMRegData.PFC)
            RestoreToDefaultAppValue(AFMRegData.SHOWTUTORIAL)
            RestoreToDefaultAppValue(AFMRegData.QUICKSTART)
            RestoreToDefaultAppValue(AFMRegData.NEWSLETTERCOUNT)
            RestoreToDefaultAppValue(AFMRegData.LEFT)
            RestoreToDefaultAppValue(AFMRegData.TOP)
            RestoreToDefaultAppValue(AFMRegData.WIDTH)
            RestoreToDefaultAppValue(AFMRegData.HEIGHT)


        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RestoreToDefaultAllAppValues"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    Private Function RestoreToDefaultAppValue(ByVal iKey As AFMRegData)

        Try
            ' Defaults are 1 for NEWSLETTER, ENABLE_SCHEDULER, SHOWTUTORIAL and QUICKSTART, 0 for
            ' PFC and NEWSLETTERCOUNT, and -1 for LEFT, TOP, WIDTH and HEIGHT. Members without a
            ' case fall through the Select and write nothing.
            Select Case iKey

                Case AFMRegData.NEWSLETTER

                    SetAppKeyValue(AFMRegData.NEWSLETTER, 1)

                Case AFMRegData.ENABLE_SCHEDULER

                    SetAppKeyValue(AFMRegData.ENABLE_SCHEDULER, 1)

                Case AFMRegData.PFC

                    SetAppKeyValue(AFMRegData.PFC, 0)

                Case AFMRegData.SHOWTUTORIAL

                    SetAppKeyValue(AFMRegData.SHOWTUTORIAL, 1)

                Case AFMRegData.QUICKSTART

                    SetAppKeyValue(AFMRegData.QUICKSTART, 1)

                Case AFMRegData.NEWSLETTERCOUNT

                    SetAppKeyValue(AFMRegData.NEWSLETTERCOUNT, 0)

                Case AFMRegData.LEFT

                    SetAppKeyValue(AFMRegData.LEFT, -1)

                Case AFMRegData.TOP

                    SetAppKeyValue(AFMRegData.TOP, -1)

                Case AFMRegData.WIDTH

                    SetAppKeyValue(AFMRegData.WIDTH, -1)

                Case AFMRegData.HEIGHT

                    SetAppKeyValue(AFMRegData.HEIGHT, -1)

            End Select

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RestoreToDefaultAppValue"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    Public Function ShouldStartScheduler() As Boolean

        Try

            ' Any stored value other than 0 counts as enabled. GetAppKeyValue writes the default 1
            ' when the value is missing, so a user with no stored preference starts the scheduler.
            ' After an exception the dialog is shown and the function returns False.
            If GetAppKeyValue(AFMRegData.ENABLE_SCHEDULER) = 0 Then
                ShouldStartScheduler = False
            Else
                ShouldStartScheduler = True
            End If


        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "ShouldStartScheduler"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Stores a udtConnectionDetails under its own Settings subkey, using the same value names that
    ''' GetRegConnDetails reads. The proxy host, login name, login password and dial-up connection
    ''' name are encrypted with the constant 40. The port is stored as given, and both flags are
    ''' stored as 1 or 0.
    ''' </summary>
    Public Sub RegSaveConnDetails(ByVal oConnectionDetails As udtConnectionDetails)

        Try
            Dim regSaveDir As RegistryKey
            Dim sConnDetKeyName As String
            sConnDetKeyName = "Software\Auto FTP Manager\Settings\Connection Details"

            Dim objAFMEncrypt As New cEncryption

            regSaveDir = Registry.CurrentUser.OpenSubKey(sConnDetKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sConnDetKeyName)
            End If

            With regSaveDir
                ' Val returns a Double, and SetValue stores any object other than an Integer or an
                ' array as a string value, so Connection Type is kept as text. GetRegConnDetails
                ' reads it back through Val, which accepts that text.
                .SetValue("Connection Type", Val(oConnectionDetails.m_iProxyType))
                .SetValue("Proxy Host", objAFMEncrypt.Encrypt(oConnectionDetails.m_sProxyName, 40))
                .SetValue("Proxy Port", oConnectionDetails.m_iProxyPort)
                If oConnectionDetails.m_bUseAunthentication Then
                    .SetValue("UA", 1)
                Else
                    .SetValue("UA", 0)
                End If
                .SetValue("LN", objAFMEncrypt.Encrypt(oConnectionDetails.m_sLoginName, 40))
                .SetValue("LP", objAFMEncrypt.Encrypt(oConnectionDetails.m_sLoginPassWord, 40))
                .SetValue("Dial Connection", objAFMEncrypt.Encrypt(oConnectionDetails.m_sDialUpConnectionName, 40))
                If oConnectionDetails.m_bAutoDialUp Then
                    .SetValue("Auto Dial", 1)
                Else
                    .SetValue("Auto Dial", 0)
                End If
                .Close()
            End With

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegSaveConnDetails"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Reads the values written by RegSaveConnDetails and decrypts the four encrypted strings with
    ''' the same constant 40. Only a stored 1 turns a flag True; any other number, including 0,
    ''' gives False.
    ''' </summary>
    Public Function GetRegConnDetails() As udtConnectionDetails

        ' oConnDet is declared outside the Try so that the Catch can still return it. Fields read
        ' before a failure keep their values, and only m_iProxyType is forced to SOCKTYPE_NOSOCK.
        Dim oConnDet As udtConnectionDetails

        Try
            Dim regSaveDir As RegistryKey
            Dim sConnDetKeyName As String
            Dim objAFMEncrypt As New cEncryption
            sConnDetKeyName = "Software\Auto FTP Manager\Settings\Connection Details"

            regSaveDir = Registry.CurrentUser.OpenSubKey(sConnDetKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sConnDetKeyName)
            End If

            With regSaveDir
                oConnDet.m_iProxyType = CShort(Val(.GetValue("Connection Type")))
                oConnDet.m_sProxyName = objAFMEncrypt.Decrypt(CStr(.GetValue("Proxy Host")), 40)
                oConnDet.m_iProxyPort = CInt(Val((.GetValue("Proxy Port"))))
                If Val(.GetValue("UA")) = 1 Then
                    oConnDet.m_bUseAunthentication = True
                Else
                    oConnDet.m_bUseAunthentication = False
                End If

                oConnDet.m_sLoginName = objAFMEncrypt.Decrypt(CStr(.GetValue("LN")), 40)
                oConnDet.m_sLoginPassWord = objAFMEncrypt.Decrypt(CStr(.GetValue("LP")), 40)
                oConnDet.m_sDialUpConnectionName = objAFMEncrypt.Decrypt(CStr(.GetValue("Dial Connection")), 40)
                If Val(.GetValue("Auto Dial")) = 1 Then
                    oConnDet.m_bAutoDialUp = True
                Else
                    oConnDet.m_bAutoDialUp = False
                End If
            End With

            GetRegConnDetails = oConnDet

        Catch excep As Exception
            oConnDet.m_iProxyType = modFTPDecl.FTPConnectionTypes.SOCKTYPE_NOSOCK
            GetRegConnDetails = oConnDet
        End Try
    End Function


    ''' <summary>
    ''' Writes the general settings under Settings\General for RegGetGeneralSettings to read. Flags
    ''' are stored as 1 or 0, the keep-alive interval in seconds and the sync time tolerance as
    ''' given, and the keep-alive command with surrounding spaces trimmed.
    ''' </summary>
    Public Sub RegSaveGeneralSettings(ByVal oGeneralSettings As frmSettings.udtGeneralSettings)

        Try
            Dim regSaveDir As RegistryKey
            Dim sGeneralSettingsKeyName As String
            sGeneralSettingsKeyName = "Software\Auto FTP Manager\Settings\General"

            Dim objAFMEncrypt As New cEncryption

            regSaveDir = Registry.CurrentUser.OpenSubKey(sGeneralSettingsKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sGeneralSettingsKeyName)
            End If




            With regSaveDir
                If oGeneralSettings.m_bEnableKeepAlive Then
                    .SetValue("Keep Alive Enable", 1)
                Else
                    .SetValue("Keep Alive Enable", 0)
                End If
                .SetValue("Keep Alive Interval", oGeneralSettings.m_iKeepAliveIntervalSecs)
                ' A Nothing keep-alive command makes Trim throw, so the dialog is shown and the
                ' two values after this line are not written.
                .SetValue("Keep Alive Command", oGeneralSettings.m_sKeepAliveCommand.Trim)
                If oGeneralSettings.m_bContinueOnError Then
                    .SetValue("Continue On Error", 1)
                Else
                    .SetValue("Continue On Error", 0)
                End If

                .SetValue("SynchIgnoreTimeDiff", oGeneralSettings.m_iIgnoreSynchTimeDiff)


                .Close()
            End With

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegSaveGeneralSettings"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub


    Public Function RegGetGeneralSettings() As frmSettings.udtGeneralSettings

        Try
            Dim regSaveDir As RegistryKey
            Dim sGeneralSettingsKeyName As String
            Dim oGeneralSettings As frmSettings.udtGeneralSettings
            Dim objAFMEncrypt As New cEncryption
            sGeneralSettingsKeyName = "Software\Auto FTP Manager\Settings\General"

            regSaveDir = Registry.CurrentUser.OpenSubKey(sGeneralSettingsKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sGeneralSettingsKeyName)
            End If

            'this is added only for the time being
            If regSaveDir.GetValue("Keep Alive Enable") Is Nothing Then
                ' When the enable flag is missing, keep-alive is switched on with 1. If the
                ' interval is missing too, 25 is written; an interval that is already present is
                ' kept. Both writes persist, so the next read finds them.
                regSaveDir.SetValue("Keep Alive Enable", 1)
                If regSaveDir.GetValue("Keep Alive Interval") Is Nothing Then
                    regSaveDir.SetValue("Keep Alive Interval", 25)
                End If
            End If

            If Val(regSaveDir.GetValue("Keep Alive Enable")) = 1 Then
                oGeneralSettings.m_bEnableKeepAlive = True
                oGeneralSettings.m_iKeepAliveIntervalSecs = CInt(Val(regSaveDir.GetValue("Keep Alive Interval")))
                oGeneralSettings.m_sKeepAliveCommand = CStr(regSaveDir.GetValue("Keep Alive Command"))

                ' Only NOOP and PWD are accepted, with exact case; anything else, including a
                ' missing value, becomes PWD. Example: a stored "noop" is returned as "PWD", while
                ' the registry still holds "noop".
                If oGeneralSettings.m_sKeepAliveCommand <> "NOOP" And oGeneralSettings.m_sKeepAliveCommand <> "PWD" Then
                    oGeneralSettings.m_sKeepAliveCommand = "PWD"
                End If

            Else
                ' With keep-alive off the returned interval is 0 and the command is Nothing,
                ' whatever the registry holds.
                oGeneralSettings.m_bEnableKeepAlive = False
                oGeneralSettings.m_iKeepAliveIntervalSecs = 0
                oGeneralSettings.m_sKeepAliveCommand = Nothing

            End If

            If Val(regSaveDir.GetValue("Continue On Error")) = 1 Then
                oGeneralSettings.m_bContinueOnError = True
            Else
                oGeneralSettings.m_bContinueOnError = False
            End If

            ' The sync time tolerance must lie between 1 and 59. 0, a missing value, negative
            ' numbers and 60 or more all fall back to 5. Example: a stored 30 is kept and a stored
            ' 60 becomes 5.
            If Val(regSaveDir.GetValue("SynchIgnoreTimeDiff")) > 0 And Val(regSaveDir.GetValue("SynchIgnoreTimeDiff")) < 60 Then
                oGeneralSettings.m_iIgnoreSynchTimeDiff = CInt(Val(regSaveDir.GetValue("SynchIgnoreTimeDiff")))
            Else
                oGeneralSettings.m_iIgnoreSynchTimeDiff = 5
            End If

            regSaveDir.Close()

            RegGetGeneralSettings = oGeneralSettings

        Catch excep As Exception
            ' When anything above throws, the caller receives a structure with every field at its
            ' default value, because the function result is never assigned.
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegGetGeneralSettings"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function


    ''' <summary>
    ''' Stores both width lists in one string value. The local widths come first, joined by commas,
    ''' then a colon, then the remote widths. Example: local {200, 60} and remote {200, 60, 60} give
    ''' "200,60:200,60,60". RegGetFMColumnWidths splits on the same two characters.
    ''' </summary>
    Public Sub RegSaveFMColumnWidths(ByVal iLocalColumnWidths() As Integer, ByVal iRemoteColumnWidths() As Integer)

        Try
            Dim iCount As Integer
            Dim regSaveDir As RegistryKey
            Dim sColummWidthString As String, sFMkeyName As String
            Dim objAFMEncrypt As New cEncryption
            sFMkeyName = "Software\Auto FTP Manager\UIS\FM"

            ' If either array is Nothing, nothing is written and the previously stored value
            ' stays.
            If iLocalColumnWidths Is Nothing Or iRemoteColumnWidths Is Nothing Then Exit Sub

            regSaveDir = Registry.CurrentUser.OpenSubKey(sFMkeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sFMkeyName)
            End If

            For iCount = LBound(iLocalColumnWidths) To UBound(iLocalColumnWidths)
                If iCount <> UBound(iLocalColumnWidths) Then
                    ' sColummWidthString starts as Nothing, and concatenation treats it as empty,
                    ' so the first width gets no leading separator.
                    sColummWidthString = sColummWidthString & iLocalColumnWidths(iCount).ToString.Trim & ","
                Else
                    sColummWidthString = sColummWidthString & iLocalColumnWidths(iCount).ToString.Trim & ":"
                End If
            Next

            For iCount = LBound(iRemoteColumnWidths) To UBound(iRemoteColumnWidths)
                If iCount <> UBound(iRemoteColumnWidths) Then
                    sColummWidthString = sColummWidthString & iRemoteColumnWidths(iCount).ToString.Trim & ","
                Else
                    sColummWidthString = sColummWidthString & iRemoteColumnWidths(iCount).ToString.Trim
                End If
            Next

            regSaveDir.SetValue("FMCWs", sColummWidthString)

            regSaveDir.Close()


        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegSaveFMColumnWidths"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Parses the FMCWs value back into the two ByRef arrays. When the value is missing or empty,
    ''' it fills five-column defaults instead.
    ''' </summary>
    Public Sub RegGetFMColumnWidths(ByRef iLocalColumnWidths() As Integer, ByRef iRemoteColumnWidths() As Integer)

        Dim iCount As Integer
        Dim regSaveDir As RegistryKey
        Dim sColummsizeString As String, sFMkeyName As String
        Dim objAFMEncrypt As New cEncryption
        Dim sDefaultValue As Short
        Dim sColumnWidthString As String
        Dim sTempArray() As String
        Dim sLocalcolumnWidths() As String
        Dim sRemoteColumnWidths() As String

        sFMkeyName = "Software\Auto FTP Manager\UIS\FM"
        sDefaultValue = 5 '5 columns to Remote Column Widths

        Try

            regSaveDir = Registry.CurrentUser.OpenSubKey(sFMkeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sFMkeyName)
            End If

            sColumnWidthString = CStr(regSaveDir.GetValue("FMCWs"))

            ' A missing value gives CStr(Nothing), which compares equal to vbNullString, so it
            ' takes the default branch.
            If sColumnWidthString <> vbNullString Then
                sTempArray = sColumnWidthString.Split(":"c)

                sLocalcolumnWidths = sTempArray(0).Split(","c)

                For iCount = LBound(sLocalcolumnWidths) To UBound(sLocalcolumnWidths)

                    ' Each array grows by one slot per width, and the width goes into the last
                    ' slot. Nothing becomes one slot and a single slot becomes two; otherwise
                    ' Length becomes the new upper bound. Widths are appended after any elements
                    ' already present, so the arrays must be Nothing on entry to receive exactly
                    ' the stored list.
                    If iLocalColumnWidths Is Nothing Then
                        ReDim iLocalColumnWidths(0)
                    ElseIf iLocalColumnWidths.Length = 1 Then
                        ReDim Preserve iLocalColumnWidths(1)
                    Else
                        ReDim Preserve iLocalColumnWidths(iLocalColumnWidths.Length)
                    End If

                    ' Val reads the leading number of each piece and gives 0 for non-numeric text,
                    ' so a damaged entry becomes a width of 0 rather than an error.
                    iLocalColumnWidths(UBound(iLocalColumnWidths)) = CInt(Val(sLocalcolumnWidths(iCount)))
                Next

                ' A stored string without ':' splits into one part, so sTempArray(1) raises an
                ' exception and the dialog is shown. The local array keeps the widths already
                ' added, and the remote array is left unchanged.
                sRemoteColumnWidths = sTempArray(1).Split(","c)
                For iCount = LBound(sRemoteColumnWidths) To UBound(sRemoteColumnWidths)


                    If iRemoteColumnWidths Is Nothing Then
                        ReDim iRemoteColumnWidths(0)
                    ElseIf iRemoteColumnWidths.Length = 1 Then
                        ReDim Preserve iRemoteColumnWidths(1)
                    Else
                        ReDim Preserve iRemoteColumnWidths(iRemoteColumnWidths.Length)
                    End If

                    iRemoteColumnWidths(UBound(iRemoteColumnWidths)) = CInt(Val(sRemoteColumnWidths(iCount)))
                Next

            Else
                ' The defaults are five columns per side, 200 for the first column and 60 for the
                ' rest, giving {200, 60, 60, 60, 60}. iCount has not been assigned on this path,
                ' so it is still 0 and the next two lines set index 0.
                ReDim iLocalColumnWidths(sDefaultValue - 1)
                ReDim iRemoteColumnWidths(sDefaultValue - 1)
                iLocalColumnWidths(iCount) = 200
                iRemoteColumnWidths(iCount) = 200
                For iCount = LBound(iLocalColumnWidths) + 1 To UBound(iLocalColumnWidths)
                    iLocalColumnWidths(iCount) = 60
                    iRemoteColumnWidths(iCount) = 60
                Next
            End If

            regSaveDir.Close()

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegGetFMColumnWidths"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Stores the show-again choice for one message under the ShowMessages subkey as the string "1"
    ''' or "0". The value is named by the enum value's ToString text, which is the member name when
    ''' the value matches a member and its number otherwise.
    ''' </summary>
    Public Sub RegSaveCustomMsgSettings(ByVal iMessageID As AFMCustomMessages, ByVal bShowAgain As Boolean)

        Try

            Dim iCount As Integer
            Dim regSaveDir As RegistryKey
            Dim sMsgKeyName As String
            Dim objAFMEncrypt As New cEncryption
            sMsgKeyName = "Software\Auto FTP Manager\ShowMessages"

            Dim sTempArray() As String
            Dim sTempString() As String

            Dim bFound As Boolean

            regSaveDir = Registry.CurrentUser.OpenSubKey(sMsgKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sMsgKeyName)
            End If


            If bShowAgain = True Then
                regSaveDir.SetValue(iMessageID.ToString.Trim, "1")
            Else
                regSaveDir.SetValue(iMessageID.ToString.Trim, "0")
            End If
            regSaveDir.Close()

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegSaveCustomMsgSettings"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when the stored string is exactly "0". A missing value does not equal
    ''' "0", so a message that was never saved is shown by default. On an exception the dialog is
    ''' shown and the function returns False.
    ''' </summary>
    Public Function RegGetCustomMsgSettings(ByVal iMessageID As AFMCustomMessages) As Boolean

        Try

            Dim iCount As Integer
            Dim regSaveDir As RegistryKey
            Dim sMsgKeyName As String
            Dim objAFMEncrypt As New cEncryption
            sMsgKeyName = "Software\Auto FTP Manager\ShowMessages"

            Dim sTempArray() As String
            Dim sTempString() As String

            Dim bFound As Boolean

            regSaveDir = Registry.CurrentUser.OpenSubKey(sMsgKeyName, True)

            If regSaveDir Is Nothing Then
                regSaveDir = Registry.CurrentUser.CreateSubKey(sMsgKeyName)
            End If

            If regSaveDir.GetValue(iMessageID.ToString.Trim) = "0" Then
                Return False
            End If
            Return True

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "RegGetCustomMsgSettings"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

    Public Function CheckForEvaluationExpire(ByVal Feature As Features) As Boolean

        Try

            Dim sFeatureName As String

            Select Case Feature


                Case Features.BACKUP
                    sFeatureName = "Site Backup"

                Case Features.CLEANUP
                    sFeatureName = "Site CLeanup"

                Case Features.FILEASSOCIATIONS
                    sFeatureName = "File associations"

                Case Features.FILESCOMPARATOR
                    sFeatureName = "File Compare"

                Case Features.FILESPREVIEW
                    sFeatureName = "Data transfer through files preview"

                Case Features.PROFILE
                    sFeatureName = "Profile wizard"

                Case Features.SCHEDULER
                    sFeatureName = "Scheduler"

                Case Features.SYNCHRONIZATION
                    sFeatureName = "Synchronization"

            End Select

            ' Returns True for any gRegStatus other than registration.Registered, whichever
            ' feature is asked about, and False once the status is Registered.
            If gRegStatus <> registration.Registered Then

                CheckForEvaluationExpire = True
                Exit Function

            End If

            CheckForEvaluationExpire = False
        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "frmMain"
                .SubroutineNameForBug = "CheckForEvaluationExpire"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function

#End Region


#Region " Error Logs "

    'Error Logging Functions 
    Public Sub ModFnWriteStartStatmtToErrorLog(ByVal sProfileName As String, ByVal Operation As modFTPDecl.Operations)

        Dim OutputFile As System.IO.FileStream
        Dim objOutput As System.IO.StreamWriter
        Dim sMiddleString As String
        Dim sStartString As String

        Try

            ' Logs are keyed by the profile's description, not its name. GetProfileDescForName
            ' maps the name first, and the path becomes ErrorLog\<description> error.log under the
            ' application folder. Every write routine below uses that path pattern.
            sProfileName = AFMProfileFunctions.modProfile.GetProfileDescForName(sProfileName)

            sMiddleString = "--------------------------------------------------------------------------------"
            ' The header written below is a blank line, a row of dashes, the start line with the
            ' current local time, and a further blank line from the trailing vbCrLf.
            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = False Then
                OutputFile = System.IO.File.Create(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log")
                OutputFile.Close()
            End If

            ' An operation outside these five cases leaves sStartString Nothing, so WriteLine
            ' writes only the line break.
            Select Case Operation

                Case modFTPDecl.Operations.OPER_BACKUP
                    sStartString = "Start of log for backup operations at " & Now().ToString

                Case modFTPDecl.Operations.OPER_CLEANUP
                    sStartString = "Start of log for cleanup operations at " & Now().ToString

                Case modFTPDecl.Operations.OPER_FILESPREVIEW
                    sStartString = "Start of log for files preview operations at " & Now().ToString

                Case modFTPDecl.Operations.OPER_RESTORE
                    sStartString = "Start of log for restoration operations at " & Now().ToString

                Case modFTPDecl.Operations.OPER_SYN
                    sStartString = "Start of log for " & "Automated Transfer".ToLower() & " operations at " & Now().ToString

            End Select

            objOutput = New StreamWriter(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log", True)
            objOutput.WriteLine(vbCrLf & sMiddleString)
            objOutput.WriteLine(sStartString & vbCrLf)
            objOutput.Close()

        Catch excep As Exception

            If Not objOutput Is Nothing Then objOutput.Close()
            If Not OutputFile Is Nothing Then OutputFile.Close()

            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns.vb"
                .SubroutineNameForBug = "ModFnWriteStartStatmtToErrorLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the closing block that mirrors the start block: a blank line, the completion line
    ''' with the current time, the dash row, and a blank line.
    ''' </summary>
    Public Sub ModFnWriteEndStatmtToErrorLog(ByVal sProfileName As String, ByVal Operation As modFTPDecl.Operations)

        Dim objOutput As StreamWriter
        Dim OutputFile As System.IO.FileStream
        Dim sMiddleString As String

        Dim sEndString As String

        Try
            sProfileName = AFMProfileFunctions.modProfile.GetProfileDescForName(sProfileName)

            sMiddleString = "--------------------------------------------------------------------------------"

            ' When no log exists yet, the start block is written first, so an end block never
            ' appears without a header. sProfileName already holds the description here, and
            ' ModFnWriteStartStatmtToErrorLog passes it through GetProfileDescForName a second
            ' time.
            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = False Then
                OutputFile = System.IO.File.Create(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log")
                OutputFile.Close()
                Call ModFnWriteStartStatmtToErrorLog(sProfileName, Operation)
            End If

            Select Case Operation

                Case modFTPDecl.Operations.OPER_BACKUP
                    sEndString = "Backup operations completed at " & Now().ToString

                Case modFTPDecl.Operations.OPER_CLEANUP
                    sEndString = "Cleanup operations completed at " & Now().ToString

                Case modFTPDecl.Operations.OPER_FILESPREVIEW
                    sEndString = "Files preview operations completed at " & Now().ToString

                Case modFTPDecl.Operations.OPER_RESTORE
                    sEndString = "Restoration operations completed at " & Now().ToString

                Case modFTPDecl.Operations.OPER_SYN
                    sEndString = "Automated Transfer operations completed at " & Now().ToString

            End Select

            objOutput = New StreamWriter(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log", True)
            objOutput.WriteLine(vbCrLf & sEndString)
            objOutput.WriteLine(sMiddleString & vbCrLf)
            objOutput.Close()

        Catch excep As Exception

            If Not objOutput Is Nothing Then objOutput.Close()
            If Not OutputFile Is Nothing Then OutputFile.Close()

            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns.vb"
                .SubroutineNameForBug = "ModFnWriteEndStatmtToErrorLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Appends sErrorString as one line to the profile's log and creates the file when needed. No
    ''' header is added, so callers write the start block first if they want one.
    ''' </summary>
    Public Sub ModFnWriteErrorStatmtToErrorLog(ByVal sProfileName As String, ByVal sErrorString As String)

        Dim objOutput As System.IO.StreamWriter
        Dim OutputFile As System.IO.FileStream

        Try
            sProfileName = AFMProfileFunctions.modProfile.GetProfileDescForName(sProfileName)

            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = False Then
                OutputFile = System.IO.File.Create(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log")
                OutputFile.Close()
            End If

            objOutput = New StreamWriter(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log", True)
            objOutput.WriteLine(sErrorString)
            objOutput.Close()
        Catch excep As Exception
            If Not objOutput Is Nothing Then objOutput.Close()
            If Not OutputFile Is Nothing Then OutputFile.Close()

            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns.vb"
                .SubroutineNameForBug = "ModFnWriteErrorStatmtToErrorLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' The path uses sProfileName exactly as passed, without the GetProfileDescForName mapping that
    ''' the write routines apply, so callers pass the description. A missing file is not treated as
    ''' an error.
    ''' </summary>
    Public Sub ModFnDeleteErrorLog(ByVal sProfileName As String)
        Try
            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = True Then
                System.IO.File.Delete(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log")
            End If

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns.vb"
                .SubroutineNameForBug = "ModFnDeleteErrorLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the log in Notepad, maximized, through Shell with the path in double quotes, so spaces
    ''' in the folder or description survive; Shell returns without waiting. Like
    ''' ModFnDeleteErrorLog it takes sProfileName as given. When no log exists, Err_LogFileNotExist
    ''' names the profile over gfrm_main.
    ''' </summary>
    Public Sub ModFnShowErrorLog(ByVal sProfileName As String)

        Dim sCmdStr As String

        Try
            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = True Then
                sCmdStr = "notepad " & Chr(34) & Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log" & Chr(34)

                Shell(sCmdStr, AppWinStyle.MaximizedFocus)
            Else

                ShowMsgBoxWithOneString(AFM_Message.AFM_Messages.Err_LogFileNotExist, sProfileName, gfrm_main)
            End If
        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns.vb"
                .SubroutineNameForBug = "ModFnShowErrorLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    'Intermediate Functions for ModFnShowMultipleErrorLogs
    Private Sub ModFnAppendErrorLogs(ByVal sProfileNames() As String)

        Dim sProfileName As String
        Dim OutputFile As System.IO.FileStream
        Dim sMiddleString As String
        Dim sCommonLogFilePath As String
        Dim objOutput As System.IO.StreamWriter

        Try
            If sProfileNames Is Nothing Then Exit Sub

            sMiddleString = "--------------------------------------------------------------------------------"
            sCommonLogFilePath = Application.StartupPath & "\ErrorLog\" & "Profile error logs.log"

            ' An old combined file is deleted and recreated empty, so each run starts fresh. When
            ' none exists, the first appending StreamWriter below creates it.
            If System.IO.File.Exists(sCommonLogFilePath) Then
                System.IO.File.Delete(sCommonLogFilePath)
                OutputFile = System.IO.File.Create(sCommonLogFilePath)
                OutputFile.Close()
            End If

            For Each sProfileName In sProfileNames

                ' The writer is closed before ModFnAppendToTempLog runs, because that helper opens
                ' its own appending writer on the same file, and an open StreamWriter shares the
                ' file only for reading. Each profile's section holds the dashes, a start line,
                ' the copied log lines, an end line and the dashes again.
                objOutput = New StreamWriter(sCommonLogFilePath, True)
                objOutput.WriteLine(vbCrLf & sMiddleString)
                objOutput.WriteLine("Start of log for profile : " & sProfileName)
                objOutput.Close()
                Call ModFnAppendToTempLog(sProfileName)

                objOutput = New StreamWriter(sCommonLogFilePath, True)
                objOutput.WriteLine("End of log for profile : " & sProfileName)
                objOutput.WriteLine(sMiddleString & vbCrLf)
                objOutput.Close()

            Next

        Catch excep As Exception
            If Not objOutput Is Nothing Then objOutput.Close()
            If Not OutputFile Is Nothing Then OutputFile.Close()

            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "ModFnAppendErrorLogs"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    'Intermediate Functions for ModFnAppendErrorLogs

    Private Sub ModFnAppendToTempLog(ByVal sProfileName As String)

        Dim objInput As StreamReader
        ' The writer is opened in the declaration, outside the Try. A failure to open the combined
        ' file therefore goes to the caller, where the Catch in ModFnAppendErrorLogs handles it.
        Dim objOutput As New StreamWriter(Application.StartupPath() & "\ErrorLog\" & "Profile error logs.log", True)
        Dim sString As String

        Try

            ' A profile without a log file adds nothing between its start and end lines in the
            ' combined log.
            If System.IO.File.Exists(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log") = True Then
                objInput = New StreamReader(Application.StartupPath() & "\ErrorLog\" & sProfileName & " error.log")

                ' Peek returns -1 at end of file, so every line is read. Empty lines are skipped,
                ' which drops the blank lines around each start and end block from the merged
                ' copy.
                Do While objInput.Peek() > -1

                    sString = objInput.ReadLine()
                    If sString <> vbNullString Then objOutput.WriteLine(sString)

                Loop

            End If

            If Not objInput Is Nothing Then objInput.Close()
            If Not objOutput Is Nothing Then objOutput.Close()

        Catch excep As Exception

            If Not objOutput Is Nothing Then objOutput.Close()
            If Not objInput Is Nothing Then objInput.Close()

            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "ModFnAppendToTempLog"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the combined log for the given profiles and opens it in Notepad in a normal window.
    ''' With sProfileNames Nothing the builder exits at once, so a combined file left from an
    ''' earlier run is opened if present. Err_NoErrorLogToShow appears only when no combined file
    ''' exists.
    ''' </summary>
    Public Function ModFnShowMultipleErrorLogs(ByVal sProfileNames() As String)

        Dim sCmdStr As String
        Dim sCommonLogFilePath As String

        Try
            sCommonLogFilePath = Application.StartupPath & "\ErrorLog\" & "Profile error logs.log"

            Call ModFnAppendErrorLogs(sProfileNames)

            If System.IO.File.Exists(sCommonLogFilePath) Then
                sCmdStr = "notepad " & Chr(34) & sCommonLogFilePath & Chr(34)

                Shell(sCmdStr, AppWinStyle.NormalFocus)
            Else

                ShowMsgBox(AFM_Message.AFM_Messages.Err_NoErrorLogToShow, gfrm_main)
            End If

        Catch excep As Exception
            Dim new_excep As New frmSendError
            With new_excep
                .FormNameForBug = "modUtilFuns"
                .SubroutineNameForBug = "ModFnShowMultipleErrorLogs"
                .ErrDescriptionForBug = excep.Message
                .Errn = -1
                .ErrStacktrace = excep.StackTrace
                .Errp = excep.Source
            End With
            new_excep.ShowDialog()
        End Try
    End Function


#End Region

#Region " Draw Functions "

    ''' <summary>
    ''' Draws a one-pixel line in LineColor between two points in the control's client coordinates,
    ''' using a Graphics object from CreateGraphics. The line is not part of the control's Paint
    ''' handling, so it disappears the next time the control repaints and must be drawn again after
    ''' that.
    ''' </summary>
    Public Sub DrawLine(ByRef objControl As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal LineColor As Color)

        Dim objBrush As New SolidBrush(LineColor)
        Dim objPen As New Pen(objBrush)
        objPen.Width = 1
        Dim objGraphics As Graphics = objControl.CreateGraphics()

        objGraphics.DrawLine(objPen, x1, y1, x2, y2)

        objPen.Dispose()
        objBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Mirrors the Win32 FLASHWINFO layout of five 32-bit fields in this order. Len of a variable
    ''' of this structure gives 5 × 4 = 20, the size written into cbSize.
    ''' </summary>
    Structure FLASHWINFO
        Dim cbSize As Integer
        Dim hWnd As Integer
        Dim dwFlags As Integer
        Dim uCount As Integer
        Dim dwTimeout As Integer
    End Structure

    Private Const FLASHW_STOP As Long = 0 ' Stop flashing. The system restores the window to its original state.
    Private Const FLASHW_CAPTION As Long = 1 ' Flash the window caption.
    Private Const FLASHW_TRAY As Long = 2 ' Flash the taskbar button.
    Private Const FLASHW_ALL As Long = 3 ' Flash both the window caption and taskbar button.
    Private Const FLASHW_TIMER As Long = 4 ' Flash continuously, until the FLASHW_STOP flag is set.
    Private Const FLASHW_TIMERNOFG As Long = 12 ' Flash continuously until the window comes to the foreground.

    Private FLASHW_FLAGS As Long

    Private Declare Ansi Function FlashWindow Lib "user32" (ByVal hwnd As Long, ByVal bInvert As Long) As Long
    Private Declare Function FlashWindowEx Lib "user32" (ByRef pfwi As FLASHWINFO) As Boolean

    ''' <summary>
    ''' Flashes only the taskbar button (flag 2, FLASHW_TRAY) 30 times; dwTimeout 0 uses the default
    ''' cursor blink rate. The Long handle is narrowed with CInt to fit the 32-bit field, so a value
    ''' outside the Integer range throws OverflowException.
    ''' </summary>
    Public Sub FlashWnd(ByVal hWnd As Long)
        Dim Flasher As FLASHWINFO
        With Flasher
            .cbSize = Len(Flasher)
            .dwFlags = 2
            .dwTimeout = 0
            .hWnd = CInt(hWnd)
            .uCount = 30
        End With
        FlashWindowEx(Flasher)
    End Sub

    ''' <summary>
    ''' Sends flag 0, FLASHW_STOP, for the same window handle to end the flashing that FlashWnd
    ''' started and restore the window's normal look.
    ''' </summary>
    Public Sub StopFlashWnd(ByVal hWnd As Long)
        Dim Flasher As FLASHWINFO
        With Flasher
            .cbSize = Len(Flasher)
            .dwFlags = 0
            .dwTimeout = 0
            .hWnd = CInt(hWnd)
            .uCount = 30
        End With
        FlashWindowEx(Flasher)
    End Sub

#End Region

#Region " Debug "

    ''' <summary>
    ''' Writes sMessage to the debug listeners when bAll is True or when the machine's DNS host name
    ''' equals the fixed name in the condition. Or evaluates both sides, so the host name is looked
    ''' up even when bAll is True. Debug calls compile only in builds that define DEBUG, so
    ''' elsewhere this line does nothing.
    ''' </summary>
    Public Sub DebugWriteLine(ByVal sMessage As String, ByVal bAll As Boolean)
        Debug.WriteLineIf(bAll Or System.Net.Dns.GetHostName.Trim = "devpc.example", sMessage)
    End Sub

    ''' <summary>
    ''' Uses the same condition as DebugWriteLine but writes without a line break, so consecutive
    ''' calls continue the same output line.
    ''' </summary>
    Public Sub DebugWrite(ByVal sMessage As String, ByVal bAll As Boolean)
        Debug.WriteIf(bAll Or System.Net.Dns.GetHostName.Trim = "devpc.example", sMessage)
    End Sub


    Public bNotifyEndofThread As Boolean ' Boolean for notifying the end of commnication thread

#End Region

#Region " Permission Check "

    ''' <summary>
    ''' Probes access to each working folder and data file, creating the folders the same way
    ''' SetFileNames does. Only an UnauthorizedAccessException leaves the function, rethrown from
    ''' whichever probe raised it; any other exception is swallowed and the next probe runs.
    ''' Otherwise the function returns True, so callers detect denied access by catching that
    ''' exception.
    ''' </summary>
    Public Function IsPermissionSetForFileFolder() As Boolean
        Dim objdirinfo As System.IO.DirectoryInfo
        Dim objdirinfoarray() As System.IO.DirectoryInfo
        Dim objfileinfoarray() As System.IO.FileInfo


        Try
            If System.IO.Directory.Exists(Application.StartupPath() & "\Data") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\Data")

            objdirinfo = New System.IO.DirectoryInfo(Application.StartupPath() & "\Data")
            ' Listing files and subfolders needs read access to the folder, so a denied listing
            ' raises UnauthorizedAccessException here.
            objfileinfoarray = objdirinfo.GetFiles("*.*")
            objdirinfoarray = objdirinfo.GetDirectories("*.*")

        Catch exp As Exception
            ' The type test compares GetType with Equals, so it matches
            ' UnauthorizedAccessException exactly and rethrows only that class.
            If exp.GetType.Equals(GetType(UnauthorizedAccessException)) Then
                Throw exp
            End If
        End Try


        Try

            If System.IO.Directory.Exists(Application.StartupPath() & "\ErrorLog") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\ErrorLog")

            objdirinfo = New System.IO.DirectoryInfo(Application.StartupPath() & "\ErrorLog")
            objfileinfoarray = objdirinfo.GetFiles("*.*")
            objdirinfoarray = objdirinfo.GetDirectories("*.*")

        Catch exp As Exception
            If exp.GetType.Equals(GetType(UnauthorizedAccessException)) Then
                Throw exp
            End If
        End Try

        Try

            If System.IO.Directory.Exists(Application.StartupPath() & "\SynchFile") = False Then _
            System.IO.Directory.CreateDirectory(Application.StartupPath() & "\SynchFile")

            objdirinfo = New System.IO.DirectoryInfo(Application.StartupPath() & "\SynchFile")
            objfileinfoarray = objdirinfo.GetFiles("*.*")
            objdirinfoarray = objdirinfo.GetDirectories("*.*")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(UnauthorizedAccessException)) Then
                Throw exp
            End If
        End Try

        Try
            ' This block assigns g_sCleanUpCaheDir here and, below, g_sProfileFileName,
            ' g_sTaskFileName and g_sFileAssocFileName, to the same paths that SetFileNames uses.
            g_sCleanUpCaheDir = Application.StartupPath() & "\Data\Cache"
            If System.IO.Directory.Exists(g_sCleanUpCaheDir) = False Then System.IO.Directory.CreateDirectory(g_sCleanUpCaheDir)

            objdirinfo = New System.IO.DirectoryInfo(g_sCleanUpCaheDir)
            objfileinfoarray = objdirinfo.GetFiles("*.*")
            objdirinfoarray = objdirinfo.GetDirectories("*.*")
        Catch exp As Exception
            If exp.GetType.Equals(GetType(UnauthorizedAccessException)) Then
                Throw exp
            End If
        End Try

        Try
            g_sProfileFileName = Application.StartupPath() & "\Data\Profiles.WUM"

            ' A missing data file is created empty and deleted straight away. This tests write
            ' access without leaving a file behind, so a later existence check still finds it
            ' missing and seeds it.
            If System.IO.File.Exists(g_sProfileFileName) = False Then
                Dim objProfileFileStream As System.IO.StreamReader

                Dim objProfileFileStreamout As System.IO.StreamWriter
                objProfileFileStreamout = New StreamWriter(g_sProfileFileName)
                objProfileFileStreamout.Close()

                If System.IO.File.Exists(g_sProfileFileName) Then
                    System.IO.File.Delete(g_sProfileFileName)
                End If
            Else
                Dim objProfileFileStream As System.IO.StreamReader

                ' An existing file is opened for reading and closed at once, which tests read
                ' access only and leaves the contents untouched.
                objProfileFileStream = New StreamReader(g_sProfileFileName)

                objProfileFileStream.Close()
            End If

            g_sTaskFileName = Application.StartupPath() & "\Data\Task.WUM"

            If System.IO.File.Exists(g_sTaskFileName) = False Then
                Dim objTaskFileStream As System.IO.StreamReader
                Dim objTaskFileStreamout As System.IO.StreamWriter

                objTaskFileStreamout = New StreamWriter(g_sTaskFileName)
                objTaskFileStreamout.Close()

                If System.IO.File.Exists(g_sTaskFileName) Then
                    System.IO.File.Delete(g_sTaskFileName)
                End If

            Else
                Dim objTaskFileStream As System.IO.StreamReader

                objTaskFileStream = New StreamReader(g_sTaskFileName)
                objTaskFileStream.Close()

            End If

            g_sFileAssocFileName = Application.StartupPath() & "\Data\FileAssoc.WUM"

            If System.IO.File.Exists(g_sFileAssocFileName) = False Then
                Dim objFileAssocFileStream As System.IO.StreamReader

                Dim objFileAssocFileStreamout As System.IO.StreamWriter
                objFileAssocFileStreamout = New StreamWriter(g_sFileAssocFileName)
                objFileAssocFileStreamout.Close()

                If System.IO.File.Exists(g_sFileAssocFileName) Then
                    System.IO.File.Delete(g_sFileAssocFileName)
                End If

            Else
                Dim objFileAssocFileStream As System.IO.StreamReader

                objFileAssocFileStream = New StreamReader(g_sFileAssocFileName)
                objFileAssocFileStream.Close()

            End If

        Catch exp As Exception
            If exp.GetType.Equals(GetType(UnauthorizedAccessException)) Then
                Throw exp
            End If
        End Try

        Return True

    End Function

#End Region

End Module
End Namespace
