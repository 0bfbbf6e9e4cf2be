' Starts the program and holds the state, constants and helpers shared across it. Main takes a
' named mutex so only one copy runs; if another copy holds it, RestorePrevInstance enumerates
' windows to bring that copy's main window forward and this process exits. Otherwise Main checks
' for required DLLs and asks moduleReg.RegDoReg for the registration state, storing it in
' gRegStatus. It then checks folder permissions, builds the main form, runs AppInit and starts the
' message loop. AppInit fills gExtensionHash, which GetExtDescFromFileName reads, and
' oExplicitActiveProfiles is what IsNextOperationAllowed counts. Unexpected errors are shown in
' frmSendError, and most handlers then end the process through ExitApplication.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Form
Imports System.Drawing
Imports System.Threading
Imports System.Text
Imports AutoFTPManager.UIFunctions
Imports System.IO
#End Region

Namespace AutoFTPManager
    Module ModuleMain

        ''' <summary>
        ''' Simplified registration state kept in gRegStatus; Main maps each moduleReg.RegStatus
        ''' value onto one of these three.
        ''' </summary>
        Public Enum registration
            Registered
            Unregisterd
            Expired
        End Enum

        ''' <summary>
        ''' Set once in Main from the RC_REGISTER call. Any status not named in that Select,
        ''' including DR_REGISTERED_NOTACTIVATED, becomes Unregisterd.
        ''' </summary>
        Public gRegStatus As registration
        ''' <summary>
        ''' Named mutex whose ownership marks the running instance. Main releases it on each
        ''' early-return path after acquiring it.
        ''' </summary>
        Public appMutex As Mutex
        Public gfrm_main As frmMain

        Public Const g_sProfileFileVer As String = "?v2.0"
        Public Const gFolderString As String = "File Folder"
        Public Const LINK_ANLYSEMAIL As String = "http://www.vendor.example/error_mailana.aspx?pid=15"
        Public Const LINK_ERRMAIL As String = "http://www.vendor.example/error_mailex.aspx?pid=15"
        Public Const LINK_CONTACTUS As String = "http://www.vendor.example/contact_us.aspx"
        Public Const LINK_PRICING As String = "http://www.vendor.example/afm_pricing.htm"
        Public Const LINK_PURCHASE As String = "https://usd.swreg.org/cgi-bin/s.cgi?s=STORE_ID&p=PRODUCT_ID&v=0&d=0&q=1&t="
        Public Const LINK_FAQ As String = "http://www.vendor.example/ans_faq.htm"
        Public Const LINK_NEWFEATURE As String = "http://www.vendor.example/new_feature.aspx"
        Public Const LINK_REPORTBUG As String = "http://www.vendor.example/report_bug.aspx?pid=15"
        Public Const LINK_SUPPORT As String = "http://www.vendor.example/email_technical_support.aspx"

        Public Const LINK_NEWSLETTER_SUBSCRIBELINK As String = "http://www.vendor.example/newsletter.aspx?pid=15"
        Public Const LINK_NEWSLETTER_SUBSCRIBECHANGE As String = "http://www.vendor.example/newsletter.aspx?cmd=2&pid=15"
        Public Const LINK_SUBSCRIBE As String = "http://www.vendor.example/subscribe_newsletter.aspx?pid=15"
        Public Const LINK_NEWSLETTER_SUBSCRIBEUNSUBSCRIBE As String = "http://www.vendor.example/newsletter.aspx?cmd=3&pid=15"
        Public Const LINK_KNOWLEDGEBASE As String = "http://www.vendor.example/knowledge_base.aspx?"
        Public Const LINK_MORE As String = "http://www.catalog.example"
        Public Const LINK_SIGN_UP_FOR_NEWS_LETTER As String = "http://www.catalog.example/newsletter.aspx"
        Public Const LINK_FOR_UPGRADE As String = "http://www.vendor.example/afm.aspx"
        Public Const LINK_FOR_SUPPORTFORUMS As String = "http://www.vendor.example/forums/default.aspx"
        Public Const LINK_FOR_TECHNICAL As String = "http://www.vendor.example/email_technical_support.aspx"
        Public Const LINK_FOR_ONLINE_RESOURCES As String = "http://www.vendor.example/resources/resources.aspx"

        ''' <summary>
        ''' Win32 calls used only by RestorePrevInstance and EnumWindowProc to find and raise
        ''' another instance's window.
        ''' </summary>
        Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Boolean
        Public Declare Function ShowWindowAsync Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
        Public Declare Auto Function GetWindowText Lib "user32" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
        ''' <summary>
        ''' Callback shape for EnumWindows. Returning True asks Windows to keep enumerating;
        ''' returning False stops it.
        ''' </summary>
        Public Delegate Function EnumWindowProcDelegate(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
        Public Declare Function EnumWindows Lib "user32" (ByVal lpEnumProc As EnumWindowProcDelegate, ByVal lParam As Integer) As Boolean
        Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

        Public Const BTN_NEW_PROFILE As Integer = 0
        Public Const BTN_QUICK_CONNECT As Integer = 1
        Public Const BTN_SYNCHRONIZE As Integer = 2
        Public Const BTN_FILE_MANAGER As Integer = 3
        Public Const BTN_STOP As Integer = 4
        Public Const BTN_COMPARE As Integer = 5
        Public Const BTN_BACKUP As Integer = 6
        Public Const BTN_SCHEDULER As Integer = 7
        Public Const BTN_DELETE_PROFILE As Integer = 8
        Public Const BTN_VIEW_PROFILE As Integer = 9

        ''' <summary>
        ''' These values are not contiguous: 3, 7 and 13 are skipped, and the view and transfer
        ''' sub-options use three-digit codes.
        ''' </summary>
        Public Const BT_BACK As Integer = 0
        Public Const BT_FORWARD As Integer = 1
        Public Const BT_UP As Integer = 2
        Public Const BT_UPLOAD As Integer = 4
        Public Const BT_DOWNLOAD As Integer = 5
        Public Const BT_DELETE As Integer = 6
        Public Const BT_MARK_UPLOAD As Integer = 8
        Public Const BT_MARK_DOWNLOAD As Integer = 9
        Public Const BT_MARK_DELETE As Integer = 10
        Public Const BT_CLEAR_ACTION As Integer = 11
        Public Const BT_APPLY As Integer = 12
        Public Const BT_REFRESH As Integer = 14
        Public Const BT_VIEW_LARGE As Integer = 141
        Public Const BT_VIEW_SMALL As Integer = 142
        Public Const BT_VIEW_LIST As Integer = 143
        Public Const BT_VIEW_DETAILS As Integer = 144
        Public Const BT_FILTER As Integer = 16
        Public Const BT_VIEW As Integer = 15
        Public Const BT_TRANSFER_AUTO As Integer = 171
        Public Const BT_TRANSFER_ASCII As Integer = 172
        Public Const BT_TRANSFER_BINARY As Integer = 173

        Public Const IMAGE_ACTIVE_PROFILE As Integer = 1
        Public Const IMAGE_INACTIVE_PROFILE As Integer = 2

        'Declarations for globally accessible variables
        Public gExtensionHash As New Hashtable

        Public Const OPERATION_FILE_MANAGER As Integer = 0
        Public Const OPERATION_SYNCHRONIZATION As Integer = 1
        Public Const OPERATION_BACKUP As Integer = 2
        Public Const OPERATION_COMPARATOR As Integer = 3
        Public Const OPERATION_CLEANUP As Integer = 4
        Public Const OPERATION_SCHEDULER As Integer = 5

        Public Const PROFILE_LIMIT As Integer = 50
        Public Const OPERATION_REG As Integer = 10
        Public Const OPERATION_UNREG As Integer = 1
        ''' <summary>
        ''' Win32 ShowWindow command codes. Only SW_SHOW and SW_MAXIMIZE are used in this module.
        ''' </summary>
        Private Const SW_HIDE As Integer = 0
        Private Const SW_SHOWNORMAL As Integer = 1
        Private Const SW_NORMAL As Integer = 1
        Private Const SW_SHOWMINIMIZED As Integer = 2
        Private Const SW_SHOWMAXIMIZED As Integer = 3
        Private Const SW_MAXIMIZE As Integer = 3
        Private Const SW_SHOWNOACTIVATE As Integer = 4
        Private Const SW_SHOW As Integer = 5
        Private Const SW_MINIMIZE As Integer = 6
        Private Const SW_SHOWMINNOACTIVE As Integer = 7
        Private Const SW_SHOWNA As Integer = 8
        Private Const SW_RESTORE As Integer = 9
        Private Const SW_SHOWDEFAULT As Integer = 10
        Private Const SW_MAX As Integer = 10

        ''' <summary>
        ''' The nine characters Windows does not allow in file and folder names.
        ''' </summary>
        Public g_chInvalidCharsArrs() As Char = New Char() {"\"c, "/"c, "*"c, "<"c, ">"c, "?"c, ":"c, """"c, "|"c}
        Public Const UNREG_LIMIT As Boolean = True

        ''' <summary>
        ''' Pairs a running profile's name with the operation it is performing;
        ''' IsNextOperationAllowed reads the operation.
        ''' </summary>
        Public Structure udtExplicitActiveProfile
            Public m_sProfileName As String
            Public m_iOperation As Operations
        End Structure

        ''' <summary>
        ''' Nothing means no profile is active, and IsNextOperationAllowed then allows the next
        ''' operation at once.
        ''' </summary>
        Public oExplicitActiveProfiles() As udtExplicitActiveProfile

        Public Const IMAGE_ACTIVE_SCHEDULE As Integer = 1
        Public Const IMAGE_INACTIVE_SCHEDULE As Integer = 2

        Public Const QUICK_CONNECT_PROFILE As Integer = 0   '0
        Public Const AUTOMATED_TRANSFER_PROFILE As Integer = 1  '1
        Public Const AUTOMATED_TRANSFER As String = "Automated Transfer"


#Region "Main"
        <STAThread()> Public Sub Main()

            Try
                ' Naming the thread makes it identifiable in a debugger's thread list.
                Thread.CurrentThread.Name = "Auto FTP Manager's Main Thread"
                ' initiallyOwned is False, so ownership is taken only by the WaitOne below.
                appMutex = New System.Threading.Mutex(False, "Auto FTP Manager")

                ' A timeout of 0 tests the mutex without blocking. False means another process
                ' already owns it.
                If appMutex.WaitOne(0, False) = False Then
                    ' ExitApplication ends with Environment.Exit, so this process stops right
                    ' after trying to raise the other instance.
                    RestorePrevInstance()
                    ExitApplication()
                    Debug.WriteLine("Mutex held")
                End If

                ' IsDllPresent shows its own message for whichever file is missing.
                If Not IsDllPresent() Then
                    appMutex.ReleaseMutex()
                    Exit Sub
                End If

                ' Parent handle 0 and RC_REGISTER. RegDoReg returns DR_DLL_NOT_LOADED when any
                ' error is raised inside it, which the case below reports.
                Select Case moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_REGISTER)
                    Case moduleReg.RegStatus.DR_NOTREGISTERED_EXPIRED
                        gRegStatus = registration.Expired

                    Case moduleReg.RegStatus.DR_REGISTERED
                        gRegStatus = registration.Registered

                    Case moduleReg.RegStatus.DR_NOTREGISTERED_NOTEXPIRED
                        gRegStatus = registration.Unregisterd

                    Case moduleReg.RegStatus.DR_DLL_NOT_LOADED
                        MsgBox("One or more required files are missing or corrupt. Please re-install Auto FTP Manager.")
                        appMutex.ReleaseMutex()
                        Exit Sub

                    Case Else
                        gRegStatus = registration.Unregisterd
                End Select

                ' Only UnauthorizedAccessException is handled here; any other exception falls
                ' through to the outer Catch.
                Try
                    modUtilFuns.IsPermissionSetForFileFolder()

                Catch ue As UnauthorizedAccessException
                    MsgBox(ue.Message)
                    appMutex.ReleaseMutex()
                    Exit Sub
                End Try

                ' The form is built before AppInit, and AppInit runs before CallOnLoad and
                ' Application.Run. File names and the extension hash therefore exist before the
                ' form's load routine and message loop start.
                gfrm_main = New frmMain
                AppInit()
                gfrm_main.CallOnLoad()
                ' Blocks until the main form closes; ExitApplication then ends the process.
                Application.Run(gfrm_main)
                ExitApplication()
            Catch ex As Exception
                ' Last-resort handler for anything raised during startup or by the message loop.
                ' It reports through frmSendError and exits.
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "Sub Main"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                ExitApplication()
            End Try

        End Sub
#End Region

#Region "Common Application Functions"

        ''' <summary>
        ''' The order matters only in that each step finishes before Main calls CallOnLoad.
        ''' </summary>
        Private Sub AppInit()
            modUtilFuns.SetFileNames()
            AFMProfileFunctions.modProfile.BuildProfRedirectHash()
            CreateHashOfExtensions()
            RegisterDllForFileManager()
        End Sub

        ''' <summary>
        ''' Hashtable.Add throws on a duplicate or Nothing key. That error is logged and the loop
        ''' goes on, so the first entry for an extension wins and later duplicates are dropped.
        ''' </summary>
        Private Sub CreateHashOfExtensions()
            Dim i As Integer
            Dim udtExt As modIconFromReg.udtExtInfo()
            udtExt = modFnGetSupportedExtentions()
            For i = LBound(udtExt) To UBound(udtExt)
                Try
                    gExtensionHash.Add(udtExt(i).szExt, udtExt(i).szInfo)
                Catch ex As Exception
                    Debug.WriteLine("Error in Extension hash build : " & ex.Message)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Lookup uses the text from the last dot, lowercased, so a hash entry is found only if its
        ''' key is stored that way. For "Report.TXT" the key is ".txt"; if no entry exists, the
        ''' result is "TXT File". "archive." yields "." and "File", and a name with no dot yields
        ''' "File".
        ''' </summary>
        Public Function GetExtDescFromFileName(ByVal sFileName As String) As String
            Dim strExt As String
            If Not sFileName.LastIndexOf(".") <= -1 Then
                strExt = sFileName.Substring(sFileName.LastIndexOf("."))
            Else
                strExt = Nothing
            End If

            If strExt = Nothing Then
                Return "File"
            Else
                If Not gExtensionHash.Item(strExt.ToLower) Is Nothing Then
                    Return gExtensionHash.Item(strExt.ToLower)
                Else
                    If Not strExt.EndsWith(".") Then
                        Return strExt.Substring(1).ToUpper & " File"
                    Else
                        Return "File"
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' ExitThread and Exit shut down the WinForms message loop and forms, and Debug.Close
        ''' flushes trace listeners. Environment.Exit(0) then ends the whole process even if other
        ''' threads are still running. The error path exits too, so callers never regain control.
        ''' </summary>
        Private Sub ExitApplication()
            Try
                System.Windows.Forms.Application.ExitThread()
                System.Windows.Forms.Application.Exit()
                System.Diagnostics.Debug.Close()
                System.Windows.Forms.Application.Exit()
                System.Environment.Exit(0)
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "ExitApplication"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                System.Environment.Exit(0)
            End Try

        End Sub

        ''' <summary>
        ''' Each file is checked in the startup folder in a fixed order, and the first missing one
        ''' stops the check with its message. Main calls this before gfrm_main is assigned, so the
        ''' fourth check passes Nothing as the message owner. If an exception is reported, the
        ''' function returns the default False, and Main exits.
        ''' </summary>
        Private Function IsDllPresent() As Boolean
            Try
                If Not System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Ras.dll") Then
                    MsgBox("A required DLL (Ras.dll) is missing. Please reinstall Auto FTP Manager.", MsgBoxStyle.Critical, _
                           "Auto FTP Manager")
                    Return False
                End If

                If Not System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\IxsaZo.dll") Then
                    MsgBox("A required DLL (IxsaZo.dll) is missing. Please reinstall Auto FTP Manager.", MsgBoxStyle.Critical, _
                           "Auto FTP Manager")
                    Return False
                End If

                If Not System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\DSRegAFM.dll") Then
                    MsgBox("A required DLL (DSRegAFM.dll) is missing. Please reinstall Auto FTP Manager.", MsgBoxStyle.Critical, _
                           "Auto FTP Manager")
                    Return False
                End If

                If Not System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\AFMUIL.Dll") Then
                    ShowMsgBox(AFM_Message.AFM_Messages.DLL_NOT_FOUND, gfrm_main)
                    Return False
                End If

                Return True
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "IsDllPresent"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
            End Try
        End Function

#End Region

        '---------- Not in use (functions related to registration ) ------------------------------

        Public Sub Check_Registration()
        End Sub

#Region "Not to be touched"
        Public Function fnDaysLeft() As Long
        End Function

        Public Function fnHasClockChanged() As Boolean
        End Function

        Public Sub RegisterUser(ByVal uname As String, ByVal key As String)
        End Sub
#End Region
        
#Region "Started operation"
        ''' <summary>
        ''' Counts active entries doing backup, synchronization or cleanup. Anything other than
        ''' DR_REGISTERED allows the operation regardless of the count. When registered, it refuses
        ''' once iCount - 1 exceeds 10. For example, 11 counted gives 10 and is allowed, while 12
        ''' gives 11 and returns False. RegDoReg is called again on each invocation.
        ''' </summary>
        Public Function IsNextOperationAllowed() As Boolean
            Dim i As Short, iCount As Short = 0
            If oExplicitActiveProfiles Is Nothing Then Return True

            'count total # of active profiles and keep track of only synchronization, backup and cleanup 
            For i = 0 To UBound(oExplicitActiveProfiles)
                If (oExplicitActiveProfiles(i).m_iOperation = Operations.OPER_BACKUP) Or _
                    (oExplicitActiveProfiles(i).m_iOperation = Operations.OPER_SYN) Or _
                    (oExplicitActiveProfiles(i).m_iOperation = Operations.OPER_CLEANUP) Then

                    iCount += 1
                End If
            Next
            If moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_CHECKONLY) <> moduleReg.RegStatus.DR_REGISTERED Then Return True
            If ((iCount - 1) > 10) Then Return False
            Return True
        End Function
#End Region

#Region "Restore En"
        ''' <summary>
        ''' Called by EnumWindows once for each top-level window, with lParam holding the process id
        ''' to match. The expected title depends on a fresh RC_CHECKONLY query, and a window is
        ''' raised only when both its owning process id and its exact title match. SW_SHOW, then
        ''' SW_MAXIMIZE, then SetForegroundWindow brings it forward. Returning True keeps
        ''' enumeration going, so every matching window is handled.
        ''' </summary>
        Public Function EnumWindowProc(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
            Try
                Dim WindowThreadProcessID As Integer
                Dim WindowTitle As New System.Text.StringBuilder(1024)
                Dim sAssign As String
                WindowThreadProcessID = 0
                ' Fills WindowThreadProcessID through the ByRef argument with the process that
                ' owns hWnd; the return value is ignored.
                GetWindowThreadProcessId(hWnd, WindowThreadProcessID)
                GetWindowText(hWnd, WindowTitle, 1024)
                If moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_CHECKONLY) <> moduleReg.RegStatus.DR_REGISTERED Then
                    sAssign = "Auto FTP Manager - UNREGISTERED"
                Else
                    sAssign = "Auto FTP Manager"
                End If

                If WindowThreadProcessID = lParam And (WindowTitle.ToString = sAssign) Then
                    Dim ip As New IntPtr(&H400FD6)
                    Dim hwndTarget As IntPtr = hWnd
                    Dim num As Integer = ip.ToInt32
                    ShowWindowAsync(hwndTarget, SW_SHOW)
                    ShowWindowAsync(hwndTarget, SW_MAXIMIZE)
                    SetForegroundWindow(hwndTarget)
                End If
                Return True
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "EnumWindowProc"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                ExitApplication()
            End Try
        End Function

        ''' <summary>
        ''' Finds processes by name, skips this process by id, and for each other one runs a full
        ''' window enumeration with that process id as lParam. EnumWindows returns only after all
        ''' callbacks finish, so the locally created delegate is still referenced while it is in
        ''' use.
        ''' </summary>
        Public Sub RestorePrevInstance()
            Try
                Dim found As Boolean = False
                Dim Proc As System.Diagnostics.Process
                Dim Procs() As System.Diagnostics.Process = _
                     System.Diagnostics.Process.GetProcessesByName("Auto FTP Manager")
                For Each Proc In Procs
                    If Proc.Id <> System.Diagnostics.Process.GetCurrentProcess.Id Then
                        Dim enumWindowCallback As New EnumWindowProcDelegate(AddressOf EnumWindowProc)
                        EnumWindows(enumWindowCallback, Proc.Id)
                        found = True
                    End If
                Next
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "RestorePrevInstance"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                ExitApplication()
            End Try
        End Sub
#End Region

#Region "Backup Name"
        ''' <summary>
        ''' readBackupRecord is called repeatedly, and a record with a Nothing label marks the end.
        ''' If an exception is reported, ExitApplication ends the process.
        ''' </summary>
        Public Function GetBackUpRecord(ByVal bkpname As String) As String
            Try
                Dim BkpInfoStruct As New modBackupDeclaration.structBackupInfo
                Dim objBackupHandling As New clsBackupFileHandling
                ' The profile name of the first record whose label equals bkpname is returned;
                ' Nothing when no record has it. The reader is closed either way.
                While (1)
                    BkpInfoStruct = objBackupHandling.readBackupRecord()
                    If BkpInfoStruct.szBackupLabel Is Nothing Then Exit While
                    If BkpInfoStruct.szBackupLabel = bkpname Then
                        objBackupHandling.closeBackupFile()
                        Return BkpInfoStruct.szProfileName
                    End If
                End While
                objBackupHandling.closeBackupFile()
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "GetBackUpRecord"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                ExitApplication()
            End Try
        End Function
#End Region

#Region "Limitations if UNREG"
        ''' <summary>
        ''' bflag 1 reads the name from szSplit(0) and the type from szSplit(1); bflag 0 shifts both
        ''' one index right. Type "2" treats the name as a backup label and resolves it to its
        ''' profile name through GetBackUpRecord before comparing it with profname. Other types
        ''' compare the name directly with the tree node text. Any mismatch shows the limit dialog.
        ''' Only the bflag 0 mismatch paths return True; all others return False.
        ''' </summary>
        Public Function ShowLimitation(ByVal szSplit() As String, ByVal bflag As Integer) As Boolean
            Try
                Dim iscsvalid As String
                ' Needs the second root node of trvProfiles to have at least one child. If it does
                ' not, indexing throws, and the Catch reports the error and exits.
                Dim profname As String = AFMProfileFunctions.modProfile.GetProfileNameForDesc(g_oFrmMain.trvProfiles.Nodes(1).Nodes(0).Text)
                If bflag = 1 Then
                    If szSplit(1) = "2" Then
                        iscsvalid = GetBackUpRecord(szSplit(0))
                        ' String.Compare ranks Nothing before any string, so a label that
                        ' GetBackUpRecord cannot find counts as a mismatch.
                        If String.Compare(iscsvalid, profname) <> 0 Then
                            g_oFrmMain.ShowLimitDialog(False)
                        End If
                    Else
                        If String.Compare(szSplit(0), g_oFrmMain.trvProfiles.Nodes(1).Nodes(0).Text) <> 0 Then
                            g_oFrmMain.ShowLimitDialog(False)
                        End If
                    End If
                ElseIf bflag = 0 Then
                    If szSplit(2) = "2" Then
                        iscsvalid = GetBackUpRecord(szSplit(1))
                        If String.Compare(iscsvalid, profname) <> 0 Then
                            g_oFrmMain.ShowLimitDialog(False)
                            Return True
                        End If
                    Else
                        If String.Compare(szSplit(1), g_oFrmMain.trvProfiles.Nodes(1).Nodes(0).Text) <> 0 Then
                            g_oFrmMain.ShowLimitDialog(False)
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim frmbug As New frmSendError
                With frmbug
                    .FormNameForBug = "ModuleMain"
                    .SubroutineNameForBug = "ShowLimitation"
                    .ErrDescriptionForBug = ex.Message
                    .Errn = -1
                    .ErrStacktrace = ex.StackTrace
                    .Errp = ex.Source
                End With
                frmbug.ShowDialog()
                ExitApplication()
            End Try
        End Function
#End Region

#Region "Get path of Extension"
        ''' <summary>
        ''' Creating a FileSystemObject tests whether the COM scripting runtime is usable. Only when
        ''' that creation throws is the DLL registration attempted.
        ''' </summary>
        Private Function RegisterDllForFileManager()
            Try
                Dim objFS As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass
            Catch ex As Exception
                RegisterDll()
            End Try
        End Function

        ''' <summary>
        ''' Late-bound WScript.Shell runs regsvr32 silently. Run does not wait by default, so True
        ''' means the command was started, not that registration succeeded.
        ''' </summary>
        Public Function RegisterDll() As Boolean
            Dim objShell
            Try
                objShell = CreateObject("WScript.Shell", "")
                objShell.Run("REGSVR32 /s scrrun.dll")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

#End Region

    End Module
End Namespace
