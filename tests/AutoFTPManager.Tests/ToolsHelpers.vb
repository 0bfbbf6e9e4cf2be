Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.AFMQuickConnectFunctions.modQuickConnect

' Helpers of the Tools, Help, tray and error report tests.
Friend NotInheritable Class ToolsHelpers

    ' The text of a window and of every control on it; of Mono's message box, its message.
    Public Shared Function AllText(ByVal oControl As Control) As String
        Dim oMessage As Reflection.FieldInfo = oControl.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim sText As String = If(oMessage Is Nothing, oControl.Text, CStr(oMessage.GetValue(oControl)))
        Return sText & " " & String.Join(" ", oControl.Controls.Cast(Of Control).Select(Function(c) AllText(c)))
    End Function

    ' Adds a quick connect profile for the test FTP server as the New Profile wizard's quick
    ' connect branch does (profile record, quick connect list, tree node, name hash), selects it
    ' and opens a File Manager on it with the toolbar's File Manager button. Returns the profile's
    ' description; the File Manager tab stays open (or closes on a failed connection).
    Public Shared Function OpenQuickConnectFileManager() As String
        Return ProgramHost.UI(Function()
                                  Dim oRec As udtProfileRec = GetProfileForQuickConnect(ProgramHost.FtpHost, ProgramHost.FtpUser, ProgramHost.FtpPassword, ProgramHost.FtpPort.ToString(), "")
                                  ProfileWrite(oRec)
                                  addQuickConnect(oRec.m_sProfileDesc)
                                  Dim oNode As New TreeNode(oRec.m_sProfileDesc, 2, 2)
                                  gfrm_main.trvProfiles.Nodes(0).Nodes.Add(oNode)
                                  BuildProfRedirectHash()
                                  gfrm_main.trvProfiles.SelectedNode = oNode
                                  ProgramHost.CallPrivate(gfrm_main, "toolbar1_ButtonClick", gfrm_main.ToolBar1, New ToolBarButtonClickEventArgs(gfrm_main.tbFileManager))
                                  Return oRec.m_sProfileDesc
                              End Function)
    End Function

    ' Closes the File Manager tab of the profile, if it is open, as its tab's close button does.
    Public Shared Sub CloseFileManager(ByVal sProfileDesc As String)
        ProgramHost.UI(Sub()
                           For i As Integer = 0 To gfrm_main._filler.TabPages.Count - 1
                               Dim oPage As Crownwood.Magic.Controls.TabPage = gfrm_main._filler.TabPages(i)
                               If oPage.Title = sProfileDesc & " [File Manager]" Then
                                   gfrm_main._filler.SelectedTab = oPage
                                   ProgramHost.CallPrivate(gfrm_main, "_filler_ClosePressed", gfrm_main._filler, EventArgs.Empty)
                                   Exit For
                               End If
                           Next
                       End Sub)
    End Sub

    ' The names in the remote list of the profile's File Manager.
    Public Shared Function RemoteNames(ByVal sProfileDesc As String) As String()
        Return ProgramHost.UI(Function()
                                  Dim oFM As Object = ProgramHost.CallPrivate(gfrm_main, "GetFMOfProfile", sProfileDesc)
                                  Dim oList As ListView = DirectCast(oFM.GetType().GetProperty("lstFMRemote", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oFM), ListView)
                                  Return oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                              End Function)
    End Function

    ' Back to a direct connection, the default that the other tests connect with.
    Public Shared Sub DirectConnection()
        ProgramHost.UI(Sub() modUtilFuns.RegSaveConnDetails(New udtConnectionDetails))
    End Sub
End Class

' Answers, while it lives, the windows that a job's run opens besides the one under test: the
' program's messages (frmAutoSizeMessage, OK), Mono's message boxes (MessageBox), and the profile
' properties that the File Manager opens after a failed connection (Cancel). Keeps their texts.
Friend NotInheritable Class WindowWatcher
    Implements IDisposable

    Private ReadOnly m_oTexts As New List(Of String)
    Private m_oTimer As System.Windows.Forms.Timer

    Public Sub New()
        ProgramHost.UI(Sub()
                           m_oTimer = New System.Windows.Forms.Timer With {.Interval = 100}
                           AddHandler m_oTimer.Tick, AddressOf Answer
                           m_oTimer.Start()
                       End Sub)
    End Sub

    Public ReadOnly Property Texts() As String()
        Get
            SyncLock m_oTexts
                Return m_oTexts.ToArray()
            End SyncLock
        End Get
    End Property

    ' Waits until a kept text contains sPart; returns all texts kept so far.
    Public Function WaitFor(ByVal sPart As String, Optional ByVal iSeconds As Integer = 30) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Dim sAll As String = String.Join(vbLf, Texts)
            If sAll.Contains(sPart) OrElse Date.Now > dtEnd Then Return sAll
            Thread.Sleep(100)
        Loop
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse f.Tag Is "answered" Then Continue For
            Dim bAnswer As Boolean = TypeOf f Is frmAutoSizeMessage OrElse TypeOf f Is frmEditProfileProperties OrElse f.GetType().Name = "MessageBoxForm"
            If Not bAnswer Then Continue For
            f.Tag = "answered"
            SyncLock m_oTexts
                m_oTexts.Add(f.GetType().Name & ": " & ToolsHelpers.AllText(f))
            End SyncLock
            If TypeOf f Is frmEditProfileProperties Then
                DirectCast(f, frmEditProfileProperties).cmdCancel.PerformClick()
            Else
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ProgramHost.UI(Sub()
                           m_oTimer.Stop()
                           m_oTimer.Dispose()
                       End Sub)
    End Sub
End Class

' A proxy at the address the tests give in the proxy settings, which is not the SOCKS server the
' program expects: it keeps what the program sends and refuses, a SOCKS 4 request with code 91
' (rejected) and a SOCKS 5 login with status 1 (failed).
Friend NotInheritable Class RefusingSocksProxy
    Implements IDisposable

    Private ReadOnly m_oListener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly m_oReceived As New List(Of Byte())

    Public Sub New()
        m_oListener.Start()
        Dim oThread As New Thread(AddressOf Serve) With {.IsBackground = True}
        oThread.Start()
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return DirectCast(m_oListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ' The requests received, one array of bytes each.
    Public ReadOnly Property Received() As Byte()()
        Get
            SyncLock m_oReceived
                Return m_oReceived.ToArray()
            End SyncLock
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                Using oClient As TcpClient = m_oListener.AcceptTcpClient()
                    Dim oStream As NetworkStream = oClient.GetStream()
                    oStream.ReadTimeout = 10000
                    Dim abyRequest As Byte() = Read(oStream)
                    If abyRequest.Length > 0 AndAlso abyRequest(0) = 4 Then
                        oStream.Write(New Byte() {0, 91, 0, 0, 0, 0, 0, 0}, 0, 8)
                    ElseIf abyRequest.Length > 0 AndAlso abyRequest(0) = 5 Then
                        ' The greeting: the user name and password method (2) is chosen.
                        oStream.Write(New Byte() {5, 2}, 0, 2)
                        Read(oStream)
                        oStream.Write(New Byte() {1, 1}, 0, 2)
                    End If
                    Thread.Sleep(500)
                End Using
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Function Read(ByVal oStream As NetworkStream) As Byte()
        Dim abyBuffer(511) As Byte
        Dim iRead As Integer = oStream.Read(abyBuffer, 0, abyBuffer.Length)
        ReDim Preserve abyBuffer(iRead - 1)
        SyncLock m_oReceived
            m_oReceived.Add(abyBuffer)
        End SyncLock
        Return abyBuffer
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oListener.Stop()
    End Sub
End Class

' Plays, through Xlib, the parts of a desktop that Xvfb lacks, for the tests that drive the
' program in its own process as a user does: the window manager's (the close request of a
' window's close box; a window minimized by its user, marked hidden in _NET_WM_STATE) and the
' system tray's (it owns the tray selection, takes the icons that dock and shows them at the top
' right of the screen).
Friend NotInheritable Class XDesktop
    Implements IDisposable

    Private Const LibX11 As String = "libX11.so.6"
    <DllImport(LibX11)> Private Shared Function XOpenDisplay(ByVal sName As IntPtr) As IntPtr
    End Function
    <DllImport(LibX11)> Private Shared Function XCloseDisplay(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XInternAtom(ByVal hDisplay As IntPtr, ByVal sName As String, ByVal bOnlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport(LibX11)> Private Shared Function XSendEvent(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByVal bPropagate As Boolean, ByVal iMask As IntPtr, ByVal alEvent As Long()) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XChangeProperty(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByVal hProperty As IntPtr, ByVal hType As IntPtr, ByVal iFormat As Integer, ByVal iMode As Integer, ByVal alData As Long(), ByVal iCount As Integer) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XDeleteProperty(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByVal hProperty As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XFlush(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XDefaultRootWindow(ByVal hDisplay As IntPtr) As IntPtr
    End Function
    <DllImport(LibX11)> Private Shared Function XCreateSimpleWindow(ByVal hDisplay As IntPtr, ByVal hParent As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal iWidth As UInteger, ByVal iHeight As UInteger, ByVal iBorder As UInteger, ByVal lBorder As IntPtr, ByVal lBackground As IntPtr) As IntPtr
    End Function
    <DllImport(LibX11)> Private Shared Function XSetSelectionOwner(ByVal hDisplay As IntPtr, ByVal hSelection As IntPtr, ByVal hOwner As IntPtr, ByVal lTime As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XPending(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XNextEvent(ByVal hDisplay As IntPtr, ByVal alEvent As Long()) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XMapWindow(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr) As Integer
    End Function
    <DllImport(LibX11)> Private Shared Function XMoveResizeWindow(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal iWidth As UInteger, ByVal iHeight As UInteger) As Integer
    End Function

    Private Const ClientMessage As Long = 33
    Private Const XA_ATOM As Integer = 4

    ' One connection for the window manager's requests (the test's thread), one for the tray
    ' (its own thread): an Xlib connection serves one thread.
    Private ReadOnly m_hDisplay As IntPtr
    Private m_hTrayDisplay As IntPtr
    Private m_bStop As Boolean
    Private ReadOnly m_oIcons As New List(Of String)
    Private m_oTrayThread As Thread

    Public Sub New()
        m_hDisplay = XOpenDisplay(IntPtr.Zero)
        If m_hDisplay = IntPtr.Zero Then Throw New InvalidOperationException("No X display")
    End Sub

    Private Function Atom(ByVal sName As String) As IntPtr
        Return XInternAtom(m_hDisplay, sName, False)
    End Function

    ' The close box: WM_DELETE_WINDOW in a WM_PROTOCOLS client message.
    Public Sub RequestClose(ByVal sWindow As String)
        Dim alEvent(23) As Long
        alEvent(0) = ClientMessage
        alEvent(3) = m_hDisplay.ToInt64()
        alEvent(4) = CLng(sWindow)
        alEvent(5) = Atom("WM_PROTOCOLS").ToInt64()
        alEvent(6) = 32
        alEvent(7) = Atom("WM_DELETE_WINDOW").ToInt64()
        XSendEvent(m_hDisplay, New IntPtr(CLng(sWindow)), False, IntPtr.Zero, alEvent)
        XFlush(m_hDisplay)
    End Sub

    ' The user minimizes the window: the window manager marks it hidden.
    Public Sub Minimize(ByVal sWindow As String)
        XChangeProperty(m_hDisplay, New IntPtr(CLng(sWindow)), Atom("_NET_WM_STATE"), New IntPtr(XA_ATOM), 32, 0, New Long() {Atom("_NET_WM_STATE_HIDDEN").ToInt64()}, 1)
        XFlush(m_hDisplay)
    End Sub

    ' The window is shown again: the window manager drops the hidden mark.
    Public Sub Restored(ByVal sWindow As String)
        XDeleteProperty(m_hDisplay, New IntPtr(CLng(sWindow)), Atom("_NET_WM_STATE"))
        XFlush(m_hDisplay)
    End Sub

    ' Starts the system tray: from now on the icons that dock show at the top right.
    Public Sub StartTray()
        Dim oReady As New ManualResetEvent(False)
        m_oTrayThread = New Thread(Sub()
                                       m_hTrayDisplay = XOpenDisplay(IntPtr.Zero)
                                       Dim hOpcode As IntPtr = XInternAtom(m_hTrayDisplay, "_NET_SYSTEM_TRAY_OPCODE", False)
                                       Dim hTray As IntPtr = XCreateSimpleWindow(m_hTrayDisplay, XDefaultRootWindow(m_hTrayDisplay), 0, 0, 1, 1, 0, IntPtr.Zero, IntPtr.Zero)
                                       XSetSelectionOwner(m_hTrayDisplay, XInternAtom(m_hTrayDisplay, "_NET_SYSTEM_TRAY_S0", False), hTray, IntPtr.Zero)
                                       XFlush(m_hTrayDisplay)
                                       oReady.Set()
                                       Dim alEvent(23) As Long
                                       Do Until m_bStop
                                           If XPending(m_hTrayDisplay) = 0 Then
                                               Thread.Sleep(50)
                                               Continue Do
                                           End If
                                           XNextEvent(m_hTrayDisplay, alEvent)
                                           ' SYSTEM_TRAY_REQUEST_DOCK (0), with the icon's window.
                                           If (alEvent(0) And &HFFFFFFFFL) = ClientMessage AndAlso alEvent(5) = hOpcode.ToInt64() AndAlso alEvent(8) = 0 Then
                                               Dim hIcon As New IntPtr(alEvent(9))
                                               XMoveResizeWindow(m_hTrayDisplay, hIcon, 1240, 0, 24, 24)
                                               XMapWindow(m_hTrayDisplay, hIcon)
                                               XFlush(m_hTrayDisplay)
                                               SyncLock m_oIcons
                                                   m_oIcons.Add(alEvent(9).ToString())
                                               End SyncLock
                                           End If
                                       Loop
                                       XCloseDisplay(m_hTrayDisplay)
                                   End Sub) With {.IsBackground = True}
        m_oTrayThread.Start()
        oReady.WaitOne()
    End Sub

    ' How many times an icon has docked.
    Public ReadOnly Property Docked() As Integer
        Get
            SyncLock m_oIcons
                Return m_oIcons.Count
            End SyncLock
        End Get
    End Property

    ' The window of the icon that docks after the first iDocked, waited for up to the given seconds.
    Public Function WaitForIcon(ByVal iDocked As Integer, Optional ByVal iSeconds As Integer = 30) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            SyncLock m_oIcons
                If m_oIcons.Count > iDocked Then Return m_oIcons(m_oIcons.Count - 1)
            End SyncLock
            If Date.Now > dtEnd Then Return Nothing
            Thread.Sleep(100)
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_bStop = True
        If m_oTrayThread IsNot Nothing Then m_oTrayThread.Join(5000)
        XCloseDisplay(m_hDisplay)
    End Sub
End Class
