Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports AutoFTPManager

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the program inside the test process as Sub Main joins it (registration answer, file names,
' the main window, AppInit, CallOnLoad), on one UI thread with its own message loop. Tests hand
' work to that thread with UI(...), and answer the program's modal windows with WhenShown(...).
' The program keeps its data beside the test's copy of the build output (Application.StartupPath).
Public NotInheritable Class ProgramHost
    Private Shared m_oAnchor As Form
    Private Shared m_oHandlers As New List(Of Func(Of Form, Boolean))
    Private Shared m_bStarted As Boolean

    ' The program's error reports (frmSendError) seen since the last TakeErrors; each is closed.
    Private Shared m_oErrors As New List(Of String)

    Public Shared Function TakeErrors() As String
        SyncLock m_oErrors
            Dim sErrors As String = String.Join(vbLf, m_oErrors)
            m_oErrors.Clear()
            Return sErrors
        End SyncLock
    End Function

    ' The throw-away FTP server of tests/ftpserver.sh.
    Public Const FtpHost As String = "127.0.0.1"
    Public Const FtpPort As Integer = 2121
    Public Const FtpUser As String = "ftptest"
    Public Const FtpPassword As String = "ftptest"
    Public Const FtpRoot As String = "/tmp/ftptest"

    Private Shared Sub StartUIThread()
        Dim oReady As New ManualResetEvent(False)
        Dim oThread As New Thread(Sub()
                                      m_oAnchor = New Form With {.ShowInTaskbar = False}
                                      Dim h As IntPtr = m_oAnchor.Handle
                                      Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 100}
                                      AddHandler oTimer.Tick, AddressOf AnswerWindows
                                      oTimer.Start()
                                      oReady.Set()
                                      Application.Run()
                                  End Sub)
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.IsBackground = True
        oThread.Start()
        oReady.WaitOne()
    End Sub

    ' Runs the action on the UI thread and waits for it; an exception comes back to the test.
    Public Shared Sub UI(ByVal oAction As Action)
        SyncLock m_oHandlers
            If m_oAnchor Is Nothing Then StartUIThread()
        End SyncLock
        Dim oError As Exception = Nothing
        m_oAnchor.Invoke(New MethodInvoker(Sub()
                                               Try
                                                   oAction()
                                               Catch ex As Exception
                                                   oError = ex
                                               End Try
                                           End Sub))
        If oError IsNot Nothing Then Throw New TargetInvocationException(oError)
    End Sub

    Public Shared Function UI(Of T)(ByVal oFunc As Func(Of T)) As T
        Dim oResult As T
        UI(Sub() oResult = oFunc())
        Return oResult
    End Function

    ' The next visible window of type TForm that opens (also a modal one) gets the action, on the
    ' UI thread; the action answers it (fills its fields, clicks its button).
    Public Shared Sub WhenShown(Of TForm As Form)(ByVal oAction As Action(Of TForm))
        SyncLock m_oHandlers
            m_oHandlers.Add(Function(f As Form)
                                If TypeOf f Is TForm Then
                                    oAction(DirectCast(f, TForm))
                                    Return True
                                End If
                                Return False
                            End Function)
        End SyncLock
    End Sub

    ' Waits until every window handed to WhenShown has been answered.
    Public Shared Sub WaitAnswered(Optional ByVal iSeconds As Integer = 60)
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            SyncLock m_oHandlers
                If m_oHandlers.Count = 0 Then Return
            End SyncLock
            If Date.Now > dtEnd Then Throw New TimeoutException("A window that the test waits for did not open")
            Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Sub AnswerWindows(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse f Is m_oAnchor OrElse f.Tag Is "answered" Then Continue For
            If TypeOf f Is frmSendError Then
                Dim oReport As frmSendError = DirectCast(f, frmSendError)
                SyncLock m_oErrors
                    m_oErrors.Add(oReport.FormNameForBug & "." & oReport.SubroutineNameForBug & ": " & oReport.ErrDescriptionForBug & vbLf & oReport.ErrStacktrace)
                End SyncLock
                f.Tag = "answered"
                f.Close()
                Continue For
            End If
            Dim oHandler As Func(Of Form, Boolean) = Nothing
            SyncLock m_oHandlers
                For Each h As Func(Of Form, Boolean) In m_oHandlers
                    If h(f) Then oHandler = h : Exit For
                Next
                If oHandler IsNot Nothing Then m_oHandlers.Remove(oHandler)
            End SyncLock
            If oHandler IsNot Nothing Then f.Tag = "answered"
        Next
    End Sub

    ' Starts the program once per test run, as Sub Main does (without its message loop and its
    ' single-instance mutex), and shows the main window. Quick Start is switched off first.
    Public Shared Sub Start()
        If m_bStarted Then Return
        m_bStarted = True
        UI(Sub()
               modUtilFuns.SetAppKeyValue(modUtilFuns.AFMRegData.QUICKSTART, 0)
               Select Case moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_REGISTER)
                   Case moduleReg.RegStatus.DR_REGISTERED
                       gRegStatus = registration.Registered
                   Case moduleReg.RegStatus.DR_NOTREGISTERED_EXPIRED
                       gRegStatus = registration.Expired
                   Case Else
                       gRegStatus = registration.Unregisterd
               End Select
               modUtilFuns.IsPermissionSetForFileFolder()
               gfrm_main = New frmMain
               GetType(ModuleMain).GetMethod("AppInit", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
               gfrm_main.CallOnLoad()
               gfrm_main.Show()
           End Sub)
    End Sub

    ' Calls a member of the program that is not public (an event handler, a private helper).
    Public Shared Function CallPrivate(ByVal oTarget As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Dim oType As Type = If(TypeOf oTarget Is Type, DirectCast(oTarget, Type), oTarget.GetType())
        Dim oMethod As MethodInfo = oType.GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
        Return oMethod.Invoke(If(TypeOf oTarget Is Type, Nothing, oTarget), args)
    End Function

    ' A folder on the FTP server that the server's user may write to; returns its remote path.
    Public Shared Function RemoteFolder(ByVal sName As String) As String
        Dim sLocal As String = Path.Combine(FtpRoot, sName)
        If Directory.Exists(sLocal) Then Directory.Delete(sLocal, True)
        Directory.CreateDirectory(sLocal)
        Process.Start("chmod", "-R 777 """ & sLocal & """").WaitForExit()
        Return "/" & sName
    End Function

    ' A throw-away local folder.
    Public Shared Function LocalFolder(ByVal sName As String) As String
        Dim sLocal As String = Path.Combine(Path.GetTempPath(), "afm-local-" & sName & "-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sLocal)
        Return sLocal
    End Function
End Class
