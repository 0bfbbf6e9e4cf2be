' Collects details of an error raised elsewhere in the program and lets the user send the report
' or skip it. Callers fill the public error fields before showing the form. Either button then
' runs sendingbugreport, which uses savebugreport1 to append one block to log.vce in the startup
' folder. When sending, sendbugreport reads the whole log back, wraps it in a self-submitting HTML
' form in log.htm, and loads that page in a hidden browser object so it posts to LINK_ERRMAIL; the
' log is deleted afterwards. The dontsendflag and dontstop fields carry which button was pressed
' into this shared path.
Option Strict Off
Option Explicit On
Imports IxsaZo

Namespace AutoFTPManager
Friend Class frmSendError
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the caller before the form is shown; savebugreport1 writes them as the Module,
    ''' Function and Description entries, and only the description is cleaned with
    ''' ParseStringForHtmlFormat.
    ''' </summary>
    Public FormNameForBug, SubroutineNameForBug, ErrDescriptionForBug As String
	''' <summary>
	''' Written as the Number entry; it reaches savebugreport1's String parameter through implicit
	''' conversion, which Option Strict Off allows.
	''' </summary>
	Public Errn As Integer
	Public Errp As String
    ''' <summary>
    ''' Written raw as the last entry of each log block.
    ''' </summary>
    Public ErrStacktrace As String

    ''' <summary>
    ''' Kept as a field so GetOSInfoString can measure its marshalled size and pass the same
    ''' instance to GetVersionEx.
    ''' </summary>
    Private osi As OSVERSIONINFO

    Public gi_progresscnt As Integer
    Public RegUser As String
    Public msxmlversion As String
    Public comctrlversion As String
    Public comdialogversion As String
    Public APP_HELP As String

    Private mblunload As Boolean
    ''' <summary>
    ''' Set True by the Send button; while True, the Don't Send branch of cmddontsend_Click does
    ''' nothing, so a send in progress can't be switched to a local-only save.
    ''' </summary>
    Private dontstop As Boolean
    ''' <summary>
    ''' True only while the Don't Send path runs; it makes sendingbugreport save the block without
    ''' posting it or deleting the log.
    ''' </summary>
    Public dontsendflag As Boolean
    Private bugpath As String
    ''' <summary>
    ''' When True at load, the form resets its flags and closes at once; the Close branch also
    ''' clears it.
    ''' </summary>
    Private mailsent As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the friendly name from GetOSVersionName in brackets, followed by the GetVersionEx
    ''' result and the major, minor and platform numbers. The Boolean result stored in an Integer
    ''' becomes -1 for True, so an NT 5.1 system gives "[Windows XP] Version: -1 Major: 5 Minor: 1
    ''' Platform: 2". Any error jumps to L0, and the function returns Nothing.
    ''' </summary>
    Public Function GetOSInfoString() As String
        On Error GoTo L0
        osi = New OSVERSIONINFO
        ' The API checks this size field, so it must be set to the marshalled size, including the
        ' 128-character szCSDVersion buffer, before the call.
        osi.dwOSVersionInfoSize = Runtime.InteropServices.Marshal.SizeOf(osi)
        Dim versionExResult As Integer = GetVersionEx(osi)
        Dim os As OperatingSystem = System.Environment.OSVersion
        Dim OsVersion As String = GetOSVersionName(os)
        'Get os version
        Return "[" & OsVersion & "] Version: " & CStr(versionExResult) & " Major: " & osi.dwMajorVersion & " Minor: " & osi.dwMinorVersion & " Platform: " & osi.dwPlatformId
L0:
    End Function

    ''' <summary>
    ''' The first matching branch wins. For example, Win32Windows 4.10 gives "Windows 98" and 4.90
    ''' gives "Windows Me", while Win32NT 5.1 or 5.2 gives "Windows XP". Any other combination, such
    ''' as NT 6.x, returns Nothing, which concatenates as an empty string, so the log shows "[]".
    ''' </summary>
    Public Function GetOSVersionName(ByVal os As OperatingSystem) As String
        ' Determine OS type.
        If (os.Platform = PlatformID.Win32Windows _
            And os.Version.Major >= 4 _
            And os.Version.Minor = 0) Then
            Return "Windows 95"
        ElseIf (os.Platform = PlatformID.Win32Windows _
            And os.Version.Major >= 4 _
            And os.Version.Minor > 0 _
            And os.Version.Minor < 90) Then
            Return "Windows 98"
        ElseIf (os.Platform = PlatformID.Win32Windows _
            And os.Version.Major >= 4 _
            And os.Version.Minor > 0 _
            And os.Version.Minor >= 90) Then
            Return "Windows Me"
        ElseIf (os.Platform = PlatformID.Win32NT _
            And os.Version.Major <= 4 _
            And os.Version.Minor = 0) Then
            Return "Windows NT"
        ElseIf (os.Platform = PlatformID.Win32NT _
            And os.Version.Major = 5 _
            And os.Version.Minor = 0) Then
            Return "Windows 2000"
        ElseIf (os.Platform = PlatformID.Win32NT _
            And os.Version.Major = 5 _
            And os.Version.Minor > 0) Then
            Return "Windows XP"
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' GlobalMemoryStatus fills ms in place. The result is "availPhys/totalPhys,
    ''' availVirt/totalVirt" in bytes, e.g. "262144000/536870912, 2000000000/2147352576".
    ''' </summary>
    Public Function GetSysMemDetails() As String
        Dim AvailPhys As Long
        Dim AvailVirt As Long
        Dim TotalPhys As Long
        Dim TotalVirt As Long
        Dim ms As MEMORYSTATUS
        GlobalMemoryStatus(ms)

        AvailPhys = ms.dwAvailPhys
        TotalPhys = ms.dwTotalPhys
        AvailVirt = ms.dwAvailVirtual
        TotalVirt = ms.dwTotalVirtual
        Return AvailPhys & "/" & TotalPhys & ", " & AvailVirt & "/" & TotalVirt
    End Function

    Public Structure VS_FIXEDFILEINFO
        Dim dwSignature As Long
        Dim dwStrucVersion As Long
        Dim dwFileVersionMS As Long
        Dim dwFileVersionLS As Long
        Dim dwProductVersionMS As Long
        Dim dwProductVersionLS As Long
        Dim dwFileFlagsMask As Long
        Dim dwFileFlags As Long
        Dim dwFileOS As Long
        Dim dwFileType As Long
        Dim dwFileSubtype As Long
        Dim dwFileDateMS As Long
        Dim dwFileDateLS As Long
    End Structure


    ''' <summary>
    ''' The ANSI entry point, with the structure passed ByRef so the API can write the version
    ''' fields back into osi.
    ''' </summary>
    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef i As OSVERSIONINFO) As Boolean
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long
    Public Declare Function HTMLHelpURL Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwnd As Long, ByVal lpHelpFile As String, ByVal wCommand As Long, ByVal dwData As String) As Long
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Long, ByVal nCmdShow As Long) As Long
    Public Declare Function OpenProcessToken Lib "advapi32" (ByVal ProcessHandle As Long, ByVal DesiredAccess As Long, ByVal TokenHandle As Long) As Long
    Public Declare Function LookupPrivilegeValue Lib "advapi32" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByVal lpLuid As LUID) As Long
    Public Declare Function AdjustTokenPrivileges Lib "advapi32" (ByVal TokenHandle As Long, ByVal DisableAllPrivileges As Long, ByVal NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Long, ByVal PreviousState As TOKEN_PRIVILEGES, ByVal ReturnLength As Long) As Long

    Public Structure MEMORYSTATUS
        Dim dwLength As Integer
        Dim dwMemoryLoad As Integer
        Dim dwTotalPhys As Long
        Dim dwAvailPhys As Long
        Dim dwTotalPageFile As Long
        Dim dwAvailPageFile As Long
        Dim dwTotalVirtual As Long
        Dim dwAvailVirtual As Long
    End Structure
    Public Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        ''' <summary>
        ''' Marshalled as a fixed inline buffer of 128 characters to match the native structure's
        ''' layout.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)> Dim szCSDVersion As String
    End Structure
    Public Const LOCALE_SENGLANGUAGE = &H1001
    Public Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Long
        Dim TheLuid As LUID
        Dim Attributes As Long
    End Structure

    Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Long, ByVal LCType As Long, ByVal lpLCData As String, ByVal cchData As Long) As Long
    Public Structure LUID
        Dim UsedPart As Long
        Dim IgnoredForNowHigh32BitPart As Long
    End Structure
    Public Const HH_DISPLAY_TOPIC As Integer = &H0
	Public Const SW_SHOWNORMAL As Integer = 1
    Public Structure LUID_AND_ATTRIBUTES
        Dim TheLuid As LUID

        Dim Attributes As Long
    End Structure
    Public Declare Sub GlobalMemoryStatus Lib "kernel32" (ByRef lpBuffer As MEMORYSTATUS)
    Public gudt_listcomputers As called
    Public Enum called
        ViewList
        Reboot
    End Enum
    Public Const LOCALE_USER_DEFAULT As Integer = &H400
    Public Const LOCALE_SYSTEM_DEFAULT As Integer = &H800

    Public Const SCAN_ENTRY As String = "Software\Active NetScan"
    ''' <summary>
    ''' The form built by sendbugreport posts the report to this address.
    ''' </summary>
    Public Const LINK_ERRMAIL As String = _
   "http://www.talnevel.com/error_mailex.aspx?pid=15"
    Public Const LINK_ANLYSEMAIL As String = _
        "http://www.talnevel.com/error_mailana.aspx?pid=16"
    Public Const LINK_CONTACTUS As String = _
        "http://www.talnevel.com/contact_us.aspx"
    Public Const LINK_PRICING As String = _
        "http://www.talnevel.com/ans_pricing.htm"
    Public Const LINK_PURCHASE As String = _
        "https://usd.swreg.org/cgi-bin/b.cgi?s=4280&p=4280ST1.x&v=0&d=0&q=1&t="
    Public Const LINK_FAQ As String = _
        "http://www.talnevel.com/ans_faq.htm"
    Public Const LINK_NEWFEATURE As String = _
        "http://www.talnevel.com/new_feature.aspx"
    Public Const LINK_REPORTBUG As String = _
        "http://www.talnevel.com/report_bug.aspx"
    Public Const LINK_SUPPORT As String = _
        "http://www.talnevel.com/email_technical_support.aspx"
    Public Const LINK_NEWSLETTER_SUBSCRIBELINK As String = _
        "http://www.talnevel.com/newsletter.aspx?pid=16"
    Public Const LINK_NEWSLETTER_SUBSCRIBECHANGE As String = _
        "http://www.talnevel.com/newsletter.aspx?cmd=2&pid=16"
    Public Const LINK_SUBSCRIBE As String = _
        "http://www.talnevel.com/subscribe_newsletter.aspx?pid=16"
    Public Const LINK_NEWSLETTER_SUBSCRIBEUNSUBSCRIBE As String = _
        "http://www.talnevel.com/newsletter.aspx?cmd=3&pid=16"
    Public Const LINK_KNOWLEDGEBASE As String = _
        "http://www.talnevel.com/knowledge_base.aspx"
    Public Enum RegStat
        Registered
        UnRegistered
        Expired
    End Enum
    Public RegStatus As RegStat
    Public Expdays As Integer
    ''' <summary>
    ''' Gets the window's system menu and removes its last two entries by position, then redraws the
    ''' title bar. The last index is removed first because removing it leaves index count-2 valid;
    ''' in the reverse order, the second removal would point past the end. Load calls this so the
    ''' dialog can only be dismissed through its own buttons.
    ''' </summary>
    Public Sub DisableCloseButton(ByVal hwnd As IntPtr)
        ' this procedure disables the close button on the window
        Dim hMenu As IntPtr
        Dim menuItemCount As Integer
        hMenu = GetSystemMenu(hwnd, False)
        menuItemCount = GetMenuItemCount(hMenu)
        ' Remove the system menu Close item and the Close button
        ' window will be disabled
        RemoveMenu(hMenu, menuItemCount - 1, MF_DISABLED Or MF_BYPOSITION)
        RemoveMenu(hMenu, menuItemCount - 2, MF_DISABLED Or MF_BYPOSITION)
        DrawMenuBar(hwnd)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the English name of the current culture, e.g. "English (United States)". When
    ''' logged, ParseStringForHtmlFormat turns the parentheses into spaces, giving "English  United
    ''' States ".
    ''' </summary>
    Private Function LangName() As String
        On Error Resume Next
        Return System.Globalization.CultureInfo.CurrentCulture.EnglishName
    End Function

    ''' <summary>
    ''' The button acts according to its caption. "&amp;Close" resets the flags and closes.
    ''' "&amp;Don't Send" saves the report locally through dontsendflag, but only while the send
    ''' button is enabled and no send is running. Any other caption does nothing.
    ''' </summary>
    Private Sub cmddontsend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddontsend.Click
        On Error Resume Next
        If cmddontsend.Text = "&Close" Then
            dontstop = False
            mailsent = False
            Me.Cursor = Cursors.Arrow
            Close()
        ElseIf cmdsendreport.Enabled And cmddontsend.Text = "&Don't Send" And Not dontstop Then
            dontsendflag = True
            ' The flag must be set before this call and cleared after it so that a later Send is
            ' not silently reduced to a local save.
            sendingbugreport()
            dontsendflag = False
            Me.Cursor = Cursors.Arrow
            Close()
        End If
    End Sub


    ''' <summary>
    ''' Replaces each listed character or entity with a space, in order, using binary
    ''' (case-sensitive) comparison. Entities like "&amp;amp;" come before the bare "&amp;" so they
    ''' vanish whole rather than leaving "amp;". For example, "x&gt;1 &amp; (y)" becomes "x 1    y
    ''' ".
    ''' </summary>
    Public Function ParseStringForHtmlFormat(ByVal sParseString As String) As String
        sParseString = Replace(sParseString, "%", " ", , , 0)
        sParseString = Replace(sParseString, "^", " ", , , 0)
        sParseString = Replace(sParseString, "$", " ", , , 0)
        sParseString = Replace(sParseString, "&amp;", " ", , , 0)
        sParseString = Replace(sParseString, "&nbsp;", " ", , , 0)
        sParseString = Replace(sParseString, "&copy;", " ", , , 0)
        sParseString = Replace(sParseString, "&gt", " ", , , 0)
        sParseString = Replace(sParseString, "&lt", " ", , , 0)
        sParseString = Replace(sParseString, ">", " ", , , 0)
        sParseString = Replace(sParseString, "%>", " ", , , 0)
        sParseString = Replace(sParseString, "'", " ", , , 0)
        sParseString = Replace(sParseString, "#", " ", , , 0)
        sParseString = Replace(sParseString, "+", " ", , , 0)
        sParseString = Replace(sParseString, "(", " ", , , 0)
        sParseString = Replace(sParseString, ")", " ", , , 0)
        sParseString = Replace(sParseString, "&", " ", , , 0)
        sParseString = Replace(sParseString, "}", " ", , , 0)
        sParseString = Replace(sParseString, "\", " ", , , 0)
        sParseString = Replace(sParseString, "Chr(13)", " ", , , 0)
        sParseString = Replace(sParseString, "Chr(10)", " ", , , 0)
        sParseString = Replace(sParseString, "Chr(0)", " ", , , 0)
        Return sParseString
    End Function


    ''' <summary>
    ''' dontstop is raised before the shared routine runs, so the Don't Send branch is inert until
    ''' the form closes.
    ''' </summary>
    Private Sub cmdsendreport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdsendreport.Click
        On Error Resume Next
        dontstop = True
        sendingbugreport()
        Me.Cursor = Cursors.Arrow
        Close()
    End Sub


    ''' <summary>
    ''' If mailsent is already set, the form clears its flags and closes before it is used.
    ''' </summary>
    Private Sub frmSendError_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        DisableCloseButton(Me.Handle)
        If mailsent Then
            dontstop = False
            mailsent = False
            Close()
        End If
    End Sub


	''' <summary>
	''' Shared by both buttons. It enables trmbugs and, if the send button is disabled, pumps
	''' pending window messages for a while. It then appends the report block and either posts the
	''' log and deletes it, or closes the form when dontsendflag is set. Any error is cleared and
	''' the function returns quietly.
	''' </summary>
	Public Function sendingbugreport()
			Dim DemoUnregistered As Object
			Dim DemoId As Object
			Dim keyID As Object
			Dim DemoExpired As Object
			'In The Form: frmSendError : No Search String: sendingbugreport 
			On Error GoTo errhandl
			trmbugs.Enabled = True
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			
			If cmdsendreport.Enabled = False Then
				Dim i, J As Short
				' 1001 × 500 gives 500,500 DoEvents calls; both counters fit in Short.
				For i = 0 To 1000
					For J = 1 To 500
						System.Windows.Forms.Application.DoEvents()
					Next 
				Next 
			End If



			If DemoId = DemoUnregistered Or DemoId = DemoExpired Then
                keyID = "Not Registered Member"
			End If
			
			' Each call appends to log.vce, so blocks saved through Don't Send stay in the file
			' and go out with the next send.
			savebugreport1(Me.FormNameForBug, Me.SubroutineNameForBug, Me.ErrDescriptionForBug, Me.Errn, Me.ErrStacktrace, Me.Errp, CStr(Now), keyID, GetOSInfoString)
			
			If Not dontsendflag Then
				sendbugreport()
                ' Deleting after a post means the next post carries only reports saved since this
                ' one.
                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\log.vce") Then
                    System.IO.File.Delete(System.Windows.Forms.Application.StartupPath & "\log.vce")
                End If
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Else
				dontsendflag = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				Me.Close()
			End If
			Exit Function
errhandl: 
			Err.Clear()
			Exit Function
	End Function

    ''' <summary>
    ''' Reads log.vce line by line and joins the lines without line breaks. Each "PID : 15" header
    ''' after the first gets " &lt;br&gt;" in front, so two blocks read "PID : 15 &lt;br&gt;Version
    ''' : ... &lt;br&gt;PID : 15 &lt;br&gt;Version : ...". The first header gets no prefix because
    ''' Bugtext still equals Nothing, which VB treats as equal to an empty string.
    ''' </summary>
    Public Function sendbugreport()
        Dim sWPath As String = Application.StartupPath
        Dim objIE
        Dim URLendcoder, Bugmsg, Bugtext As String
        'read from the file
        Dim objreader As System.IO.StreamReader
        Dim objwriter As System.IO.StreamWriter
        Try
            objreader = New System.IO.StreamReader(Application.StartupPath & "\log.vce")
        Catch ExceptionsyError As Exception
        End Try
        Do While True
            Bugmsg = objreader.ReadLine
            If Bugmsg Is Nothing Then
                Exit Do
            Else
                If Bugmsg = "PID : 15" And Not Bugtext = Nothing Then
                    Bugtext = Bugtext & " <br>"
                End If
                Bugtext = Bugtext & Bugmsg
            End If
        Loop
        objreader.Close()
        ' Builds a page whose onload script submits the hidden form by POST. Bugtext is
        ' HTML-encoded so that quotes and tags in the log cannot end the value attribute early;
        ' "<br>" is stored as "&lt;br&gt;" and decoded back by the browser when the form is
        ' submitted.
        URLendcoder = "<html>" & vbCrLf
        URLendcoder = URLendcoder & "<head>" & vbCrLf
        URLendcoder = URLendcoder & "<script language='javascript'>" & vbCrLf
        URLendcoder = URLendcoder & "function justSubmit()" & vbCrLf
        URLendcoder = URLendcoder & "{" & vbCrLf
        URLendcoder = URLendcoder & "document.frmlogin.submit()" & vbCrLf
        URLendcoder = URLendcoder & "}" & vbCrLf
        URLendcoder = URLendcoder & "</script>" & vbCrLf
        URLendcoder = URLendcoder & "</head>" & vbCrLf
        URLendcoder = URLendcoder & "<body onload='justSubmit()'>"
        URLendcoder = URLendcoder & "<form name=frmlogin action='" & LINK_ERRMAIL & "' method=post>"
        URLendcoder = URLendcoder & "<INPUT type='hidden' NAME='bodytext' value='" & System.Net.WebUtility.HtmlEncode(Bugtext) & "'>"
        URLendcoder = URLendcoder & "</form>"
        URLendcoder = URLendcoder & "</body>"
        URLendcoder = URLendcoder & "</html>"
        'write the HTML page in the same path as the txt file.
        objwriter = New System.IO.StreamWriter(Application.StartupPath & "\log.htm")
        objwriter.Write(URLendcoder)
        objwriter.Close()
        ' Late binding, allowed by Option Strict Off, creates the browser object. It is never made
        ' visible, so the post happens without showing a window.
        objIE = CreateObject("InternetExplorer.Application") 'create an instance of IE
        objIE.Navigate((sWPath & "\log.htm")) 'go to the page which includes the onload javascript tag.
        ' Polls Busy until the page has loaded and its onload submit has been processed; the
        ' second loop repeats the same check.
        Do Until objIE.Busy = False 'wait until the page is loaded
            ' this will guarentee that the form is submitted but DONT show IE
        Loop ' loop again until the job is finished
        Do Until objIE.Busy = False
        Loop
        Exit Function
    End Function 'send mail

    ''' <summary>
    ''' Opens log.vce in append mode and writes one block. The block starts with the exact header
    ''' "PID : 15", which sendbugreport uses to separate blocks; each entry follows on a line
    ''' starting " &lt;br&gt;", and a lone space line ends the block. On error, a message box shows
    ''' the error description.
    ''' </summary>
    Public Function savebugreport1(ByRef frmname As String, ByRef subname As String, ByRef desc As String, ByRef errnumber As String, ByRef errStackTr As String, ByRef errpath As String, ByRef dt1 As String, ByRef id As String, ByRef os As String)
        On Error GoTo errhandl
        Dim exepath As String
        Dim logWriter As System.IO.StreamWriter = New System.IO.StreamWriter(Application.StartupPath & "\log.vce", True)
        exepath = Application.StartupPath & "\log.vce"
        logWriter.WriteLine("PID : 15")
        Dim strVersion As String
        ' The buffer is pre-filled with 20 spaces and its length passed, then trimmed so the
        ' padding is not logged.
        strVersion = New String(" "c, 20)
        Call GetProductVersion(strVersion, 20)
        strVersion = strVersion.Trim()
        logWriter.WriteLine(" <br>" & "Version : " & strVersion)
        ' Written as month/day/year hour:minute without zero padding, so 9:05 is written "9:5".
        logWriter.WriteLine(" <br>" & "Date : " & CStr(Date.Now.Month) & "/" & CStr(Date.Now.Day) & "/" & CStr(Date.Now.Year) & " " & CStr(Date.Now.Hour) & ":" & CStr(Date.Now.Minute))
        logWriter.WriteLine(" <br>" & "OS : " & os)
        logWriter.WriteLine(" <br>" & "Number : " & errnumber)
        logWriter.WriteLine(" <br>" & "Function : " & subname)
        logWriter.WriteLine(" <br>" & "Module : " & frmname)
        logWriter.WriteLine(" <br>" & "Description : " & ParseStringForHtmlFormat(desc))
        ' Logs the runtime's major and minor version from Environment.Version, e.g. "4, 0".
        logWriter.WriteLine(" <br>" & "File Vers : " & CStr(System.Environment.Version.Major) & ", " & CStr(System.Environment.Version.Minor))
        logWriter.WriteLine(" <br>" & "Mem Status : " & GetSysMemDetails)
        logWriter.WriteLine(" <br>" & "Lang ID : " & ParseStringForHtmlFormat(LangName))
        logWriter.WriteLine(" <br>" & "Stack Trace : " & errStackTr)
        logWriter.WriteLine(" ")
        logWriter.Close()
        Exit Function
errhandl:
        MsgBox(Err.Description)
    End Function

    Private Sub lblviewerror_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblviewerror.Click
        Call ShowErrorReport()
    End Sub

    ''' <summary>
    ''' Shows a fixed notice describing what the report contains; nothing is sent from here.
    ''' </summary>
    Private Sub ShowErrorReport()
        Dim strErrorInfo As String
        strErrorInfo = "This error report includes information regarding the condition of Auto FTP Manager when the problem occured and the Operating System Version." & vbCrLf & vbCrLf & "We do not collect your files, name, address and/or e-mail address or any other form of personally identifiable information. The error report does not contain any Customer Specific Information whatsoever. " & vbCrLf & vbCrLf & "The data we collect will only be used to fix the problem. If more information is available we will let you know. This error report will be considered confidential and will not be used for any marketing purposes by TalneVel."
        MsgBox(strErrorInfo, MsgBoxStyle.Information, "Auto FTP Manager")
    End Sub

    ''' <summary>
    ''' Always returns Nothing.
    ''' </summary>
    Private Function GetFileVersions2() As Object
        Return Nothing
    End Function

End Class
End Namespace
