' Builds and runs the per-profile transfer view on a tab page. The view is a main panel holding a
' queue list, a log list, a button panel and a three-panel status bar whose first panel is drawn
' as a progress bar. The constructor creates the controls, then AddSynchTab docks the main panel
' into the tab and does the first layout, after which list-column auto-sizing stops except where
' later calls repeat it. InitializeSharedData stores the transfer collections in objSharedData and
' sets the buttons from the queue contents; the Get properties read and replace those same fields.
' The continue and stop buttons pass the profile name on to the main form and its synchronization
' thread.
Imports AutoFTPManager.AFMProfileFunctions.modProfile
Imports AutoFTPManager.modSynchDeclarations
Imports System.Runtime.InteropServices
Namespace AutoFTPManager
Public Class cSynchControls

    Private m_sProfileName As String
    Private m_oTabPage As Crownwood.Magic.Controls.TabPage
    Private iSynchWinType As Integer
    Dim objSharedData As SharedData
    Public iCnt As Integer
    ''' <summary>
    ''' Stays True only until AddSynchTab finishes its first layout; the list Resize handlers size
    ''' columns only while it is set.
    ''' </summary>
    Private bFirstTime As Boolean = True
    ''' <summary>
    ''' The concatenation yields "Please click on 'Continue File Transfer' to start actual automated
    ''' transfer."; DisplaySynchButton and HideHelpText show it again after it has been cleared.
    ''' </summary>
    Private SYNCH_HELP_TEXT As String = "Please click on 'Continue File Transfer" & _
            "' to start actual " & "Automated Transfer".ToLower & "."
    ''' <summary>
    ''' Set from the constructor argument and forced to True by EnableSynchLog.
    ''' </summary>
    Public m_bPreviewsynch As Boolean = False

    ' Code to get every control's resolution
    Private Declare Auto Function MapDialogRect Lib "user32.dll" (ByVal hwnd As IntPtr, _
                                                                  ByVal lpRect As IntPtr) _
                                                                     As Boolean
    Private Declare Auto Function GetDesktopWindow Lib "user32.dll" Alias "GetDesktopWindow" () As IntPtr
    Private Declare Auto Function GetDC Lib "user32.dll" Alias "GetDC" (ByVal hWnd As IntPtr) As IntPtr
    Private Declare Auto Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Auto Function ReleaseDC Lib "user32.dll" Alias "ReleaseDC" (ByVal hWnd As IntPtr, ByVal hdc As IntPtr) As Integer

    ''' <summary>
    ''' The order matters: InitControls must create the panels before SetHelpString is attached to
    ''' the tab page and before AddSynchTab docks them.
    ''' </summary>
    Public Sub New(ByVal sProfileName As String, _
                   ByVal oTabPage As Crownwood.Magic.Controls.TabPage, _
                   Optional ByVal bPreview As Boolean = False)
        m_sProfileName = sProfileName
        m_oTabPage = oTabPage
        m_bPreviewsynch = bPreview
        CheckForSmallFonts()
        InitControls()
        SetHelpString(m_oTabPage, "UnderstandingSynchronizationProcess.htm")
    End Sub

    Private iSLarge As Boolean
    ''' <summary>
    ''' Call once, after construction: it clears bFirstTime, so calling it again would not redo the
    ''' column sizing.
    ''' </summary>
    Public Function AddSynchTab(ByVal sProfileName As String, _
                                Optional ByVal bIsSynchByScheduler As Boolean = False) _
                                    As Crownwood.Magic.Controls.TabPage
        sProfileName = GetProfileDescForName(sProfileName)
        ' PlaceSynchControls then overwrites Name from the stored profile name plus "_m_oTabPage",
        ' so that later value is the one that remains.
        m_oTabPage.Name = sProfileName & " [" & "Automated Transfer" & "]"
        PlaceSynchControls(m_oTabPage, sProfileName, Operations.OPER_SYN)
        ' Forces the 70/30 split at once, because the Resize event may not fire if the docked size
        ' does not change.
        pnlSynchMain_Resize(pnlSynchMain, New System.EventArgs)
        bFirstTime = False
        ' A scheduled run hides the whole button panel, so no continue or stop button is offered
        ' there.
        If bIsSynchByScheduler Then
            pnlButton.Visible = False
            iSynchWinType = 1
        Else
            iSynchWinType = 2
        End If
        Return m_oTabPage
    End Function

    Private Sub PlaceSynchControls(ByRef oTabPage As Crownwood.Magic.Controls.TabPage, _
                                   ByVal sProfileName As String, _
                                   ByVal oOperation As Operations)
        oTabPage.Name = m_sProfileName & "_m_oTabPage"
        ' Adding the panel before docking it lets Fill take the tab page's client size; the status
        ' bar widths are then recomputed for that size.
        oTabPage.Controls.Add(pnlSynchMain)
        pnlSynchMain.Dock = DockStyle.Fill
        stbSynch_Resize(stbSynch, New System.EventArgs)
    End Sub


    ''' <summary>
    ''' Every control field is created here, before InitializeComponent runs, so the layout code
    ''' finds the objects already built.
    ''' </summary>
    Private Sub InitControls()
        lblLogHeading = New Label
        lblQueueHeading = New Label
        lstSynchQueue = New ListView
        lstSynchLog = New ListView
        spltSynchHorizontal = New Splitter
        pnlSynchMain = New System.Windows.Forms.Panel
        pnlSynchTop = New System.Windows.Forms.Panel
        pnlSynchBottom = New System.Windows.Forms.Panel
        pnlSynchStatus = New System.Windows.Forms.Panel
        stbSynch = New System.Windows.Forms.StatusBar
        sbPanel1 = New System.Windows.Forms.StatusBarPanel
        sbPanel2 = New System.Windows.Forms.StatusBarPanel
        sbPanel3 = New System.Windows.Forms.StatusBarPanel
        chSynchQ1 = New System.Windows.Forms.ColumnHeader
        chSynchQ2 = New System.Windows.Forms.ColumnHeader
        chSynchLog1 = New System.Windows.Forms.ColumnHeader
        chSynchLog2 = New System.Windows.Forms.ColumnHeader
        pnlButton = New System.Windows.Forms.Panel
        lblsynchhelp = New System.Windows.Forms.Label
        chSynchQ3 = New System.Windows.Forms.ColumnHeader
        chSynchQ4 = New System.Windows.Forms.ColumnHeader
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Walks a fixed path by child index: the tab's first child panel, its child at index 1, then
    ''' that panel's first control. Any change to control order or nesting breaks it.
    ''' </summary>
    Private Function GetSynchLog(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) _
                                    As ListView
        Dim oSynchControls As Panel
        oSynchControls = oTabPage.Controls(0)
        oSynchControls = oSynchControls.Controls(1)
        Return oSynchControls.Controls(0)
    End Function

    ''' <summary>
    ''' Same walk as GetSynchLog, but through the child at index 2, which holds the queue list.
    ''' </summary>
    Private Function GetSynchQueue(ByRef oTabPage As Crownwood.Magic.Controls.TabPage) _
                                    As ListView
        Dim oSynchControls As Panel
        oSynchControls = oTabPage.Controls(0)
        oSynchControls = oSynchControls.Controls(2)
        Return oSynchControls.Controls(0)
    End Function

    ''' <summary>
    ''' Bundles the log, queue and status bar references so callers can fill them without reaching
    ''' into the panels.
    ''' </summary>
    Public Function GetProfileSynchControls() As udtSynchControls
        Dim oSynchControls As udtSynchControls
        oSynchControls.m_olstSynchLog = lstSynchLog
        oSynchControls.m_olstSynchQueue = lstSynchQueue
        oSynchControls.m_oStatusBar = stbSynch
        Return oSynchControls
    End Function

    Private Sub DisposeObjects()

    End Sub

    Private Sub DisposeControls()
        DisposeChildControls(m_oTabPage)
    End Sub

    ''' <summary>
    ''' Depth first: children that have their own children are recursed into and disposed before
    ''' their parent. The control itself is disposed last, and errors from Dispose are swallowed; a
    ''' Nothing argument returns at once.
    ''' </summary>
    Private Sub DisposeChildControls(ByRef oControl As Control)

        If (oControl Is Nothing) = True Then Exit Sub
        Dim oChildControl As Control
        If oControl.Controls.Count > 0 Then
            For Each oChildControl In oControl.Controls
                If Not (oChildControl Is Nothing) Then
                    If oChildControl.Controls.Count > 0 Then
                        DisposeChildControls(oChildControl)
                    End If
                End If
            Next
        End If
        If Not (oControl Is Nothing) Then
            Try
                oControl.Dispose()
            Catch ex As Exception

            End Try
        End If
    End Sub


    Private Sub pnlSynchMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSynchMain.Resize
        ' Example: a 500 pixel main panel gives 350-20=330 for the top and 150-20=130 for the
        ' bottom, leaving 40 pixels for the splitter and the rest.
        pnlSynchTop.Height = CInt((pnlSynchMain.Height * 0.7) - 20)
        pnlSynchBottom.Height = CInt((pnlSynchMain.Height * 0.3) - 20)
    End Sub

    Private Sub stbSynch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles stbSynch.Resize
        Try
            ' Splits the width 30/20/50; a 400 pixel bar gives 120, 80 and 200. A zero width is
            ' skipped, so panel widths are never set to zero.
            If (Not sbPanel1 Is Nothing) And (stbSynch.Width > 0) Then
                sbPanel1.Width = CInt(stbSynch.Width * 0.3)
                sbPanel2.Width = CInt(stbSynch.Width * 0.2)
                sbPanel3.Width = CInt(stbSynch.Width * 0.5)
            End If
        Catch ex As Exception
            Debug.WriteLine("Error in Resize of Synch StatusBar : " & ex.Message)
        End Try
    End Sub

    Private Sub lstSynchQueue_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSynchQueue.Resize
        ' After the first layout only pnlSynchBottom_Resize keeps the queue columns proportional;
        ' the log columns are resized again only through EnableSynchLog.
        If bFirstTime Then lstSynchQueueResize()
    End Sub

    Private Sub lstSynchLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSynchLog.Resize
        If bFirstTime Then lstSynchLogResize()
    End Sub

    Private Sub lstSynchQueueResize()
        ' Gives each of the four columns a quarter; CInt rounds, so 401 pixels gives 100.25 and
        ' then 100 per column.
        If (lstSynchQueue.Width > 0) And (lstSynchQueue.Columns.Count > 0) Then
            lstSynchQueue.Columns(0).Width = CInt(lstSynchQueue.Width / 4)
            lstSynchQueue.Columns(1).Width = CInt(lstSynchQueue.Width / 4)
            lstSynchQueue.Columns(2).Width = CInt(lstSynchQueue.Width / 4)
            lstSynchQueue.Columns(3).Width = CInt(lstSynchQueue.Width / 4)
        End If
    End Sub

    Private Sub lstSynchLogResize()
        If (lstSynchLog.Width > 0) And (lstSynchLog.Columns.Count > 0) Then
            ' Two equal halves; an 801 pixel list gives 400.5, which CInt rounds to even, 400.
            lstSynchLog.Columns(0).Width = CInt(lstSynchLog.Width / 2)
            lstSynchLog.Columns(1).Width = CInt(lstSynchLog.Width / 2)
        End If
    End Sub

    Public Property Profilename() As String
        Get
            Return m_sProfileName
        End Get
        Set(ByVal Value As String)
            m_sProfileName = Value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Subject : Draws the status bar
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub stbSynch_DrawItem(ByVal sender As Object, ByVal sbdevent As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles stbSynch.DrawItem
        Try
            Dim g As Graphics
            g = sbdevent.Graphics
            If sbdevent.Panel Is sbPanel1 Then
                ' Example: a 200 pixel panel with iCnt = 25 fills 200*25/100 = 50 pixels, inset 2
                ' pixels at the top and bottom.
                g.FillRectangle(Brushes.DarkBlue, sbdevent.Bounds.X, _
                    sbdevent.Bounds.Y + 2, CInt((sbdevent.Bounds.Width * iCnt) / 100), _
                    sbdevent.Bounds.Height - 4)
                ' After a completed preview with an empty queue, blanks are drawn instead of a
                ' percentage, so no misleading "0%" appears.
                If String.Compare(sbPanel3.Text.ToLower, _
                                  "preview of " & "Automated Transfer".ToLower() & " completed") = 0 Then
                    If lstSynchQueue.Items.Count <= 0 Then
                        sbdevent.Graphics.DrawString("   ", gfrm_main.Font, Brushes.Black, _
                            CInt(sbdevent.Bounds.Left + (sbdevent.Bounds.Width / 2)) - 10, _
                            sbdevent.Bounds.Top + 2)
                        Exit Sub
                    End If
                End If
                ' Any status text starting with "error", in any case, also suppresses the
                ' percentage.
                If sbPanel3.Text.ToLower.StartsWith("error") Then
                    sbdevent.Graphics.DrawString("   ", gfrm_main.Font, Brushes.Black, _
                     CInt(sbdevent.Bounds.Left + (sbdevent.Bounds.Width / 2)) - 10, _
                     sbdevent.Bounds.Top + 2)
                    Exit Sub
                End If
                ' The text sits 10 pixels left of the panel centre; from 48% the dark fill reaches
                ' it, so the text switches from black to white to stay readable.
                If iCnt < 48 Then
                    sbdevent.Graphics.DrawString(iCnt & "%", gfrm_main.Font, Brushes.Black, _
                        CInt(sbdevent.Bounds.Left + (sbdevent.Bounds.Width / 2)) - 10, _
                        sbdevent.Bounds.Top + 2)
                Else
                    sbdevent.Graphics.DrawString(iCnt & "%", gfrm_main.Font, Brushes.White, _
                        CInt(sbdevent.Bounds.Left + (sbdevent.Bounds.Width / 2)) - 10, _
                        sbdevent.Bounds.Top + 2)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub EnableSynchLog()
        m_bPreviewsynch = True
        ' Docking the top panel to Top changes the list width, so the log columns are recomputed
        ' here, since the Resize handler stops after the first layout.
        Me.pnlSynchTop.Dock = System.Windows.Forms.DockStyle.Top
        lstSynchLogResize()
    End Sub

    Private Sub pnlButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
                                Handles pnlButton.Resize
        ' Right-aligns the stop button 5 pixels from the edge, with continue 8 pixels to its left.
        ' Example: width 300, stop 75 gives 220; a continue width of 120 then gives 92.
        btnStopSynch.Left = pnlButton.Width - btnStopSynch.Width - 5
        btnsynch.Left = btnStopSynch.Left - btnsynch.Width - 8
    End Sub

    Public Function InitializeSharedData(ByVal m_hstable As Hashtable, _
                                         ByVal iTDownload As Long, _
                                         ByVal iTUpload As Long, _
                                         ByVal arLstReplaceUpload As ArrayList, _
                                         ByVal arLstReplaceDownload As ArrayList, _
                                         ByVal m_arrDeleteLocal As ArrayList, _
                                         ByVal m_arrDeleteRemote As ArrayList)
        ' The collections are stored as references, not copies. The queue must already be filled,
        ' because its item count decides whether continue is enabled and focused or disabled with
        ' a "no file found" message.
        Try

            objSharedData.m_hsdownloadWithDate = m_hstable
            objSharedData.lTotalDownload = iTDownload
            objSharedData.lTotalUpload = iTUpload
            objSharedData.arLstReplaceUpload = arLstReplaceUpload
            objSharedData.arLstReplaceDownload = arLstReplaceDownload
            objSharedData.m_arrDeleteLocal = m_arrDeleteLocal
            objSharedData.m_arrDeleteRemote = m_arrDeleteRemote
            If lstSynchQueue.Items.Count > 0 Then
                btnsynch.Enabled = True
                btnsynch.Select()
                btnsynch.Focus()
            Else
                btnsynch.Enabled = False
                lblsynchhelp.Text = "No file found for " & "Automated Transfer".ToLower() & "."
            End If
            btnStopSynch.Enabled = False
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Property GetHashofDownloadFile() As Hashtable
        Get
            ' Reading this property also disables the continue button, so a caller that fetches
            ' the download table prevents a second start.
            btnsynch.Enabled = False
            Return objSharedData.m_hsdownloadWithDate
        End Get
        Set(ByVal Value As Hashtable)
            objSharedData.m_hsdownloadWithDate = Value
        End Set
    End Property

    Public Property GetTotalDownloadSize() As Long
        Get
            Return objSharedData.lTotalDownload
        End Get
        Set(ByVal Value As Long)
            objSharedData.lTotalDownload = Value
        End Set
    End Property

    Public Property GetTotalUploadSize() As Long
        Get
            Return objSharedData.lTotalUpload
        End Get
        Set(ByVal Value As Long)
            objSharedData.lTotalUpload = Value
        End Set
    End Property


    Public Property GetReplaceUploadArray() As ArrayList
        Get
            Return objSharedData.arLstReplaceUpload
        End Get
        Set(ByVal Value As ArrayList)
            objSharedData.arLstReplaceUpload = Value
        End Set
    End Property


    Public Property GetReplaceDownloadArray() As ArrayList
        Get
            Return objSharedData.arLstReplaceDownload
        End Get
        Set(ByVal Value As ArrayList)
            objSharedData.arLstReplaceDownload = Value
        End Set
    End Property

    Public Property GetDeleteFolderListForLocal() As ArrayList
        Get
            Return objSharedData.m_arrDeleteLocal
        End Get
        Set(ByVal Value As ArrayList)
            objSharedData.m_arrDeleteLocal = Value
        End Set
    End Property

    Public Property GetDeleteFolderListForRemote() As ArrayList
        Get
            Return objSharedData.m_arrDeleteRemote
        End Get
        Set(ByVal Value As ArrayList)
            objSharedData.m_arrDeleteRemote = Value
        End Set
    End Property

    ''' <summary>
    ''' Puts the panel into the running state: continue off, stop on, help text restored.
    ''' </summary>
    Public Function DisplaySynchButton()
        pnlButton.Visible = True
        btnsynch.Enabled = False
        btnStopSynch.Enabled = True
        lblsynchhelp.Text = SYNCH_HELP_TEXT
    End Function

    Public Sub DisableSynchButtonPanel()
        pnlButton.Visible = False
        btnsynch.Enabled = False
    End Sub

    Private Sub btnsynch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles btnsynch.Click
        ' Stop is enabled before handing over, so the transfer can be halted as soon as it starts.
        btnStopSynch.Enabled = True
        lblsynchhelp.Text = ""
        gfrm_main.ContinueFileTransfer(m_sProfileName)
    End Sub

    Public Function DeleteTempFiles()
        Try
            ' Each temporary file name is the profile name with "\" and "/" removed plus a
            ' two-letter suffix. Example: profile "a/b" gives SynchFile\abUF. The existence check
            ' skips missing files without an error.
            If IO.File.Exists(Application.StartupPath & "\SynchFile\" & _
                m_sProfileName.Replace("\", "").Replace("/", "") & "UF") = True Then
                IO.File.Delete(Application.StartupPath & "\SynchFile\" & _
                    m_sProfileName.Replace("\", "").Replace("/", "") & "UF")
            End If
            If IO.File.Exists(Application.StartupPath & "\SynchFile\" & _
                m_sProfileName.Replace("\", "").Replace("/", "") & "UD") = True Then
                IO.File.Delete(Application.StartupPath & "\SynchFile\" & _
                    m_sProfileName.Replace("\", "").Replace("/", "") & "UD")
            End If
            If IO.File.Exists(Application.StartupPath & "\SynchFile\" & _
                m_sProfileName.Replace("\", "").Replace("/", "") & "DF") = True Then
                IO.File.Delete(Application.StartupPath & "\SynchFile\" & _
                    m_sProfileName.Replace("\", "").Replace("/", "") & "DF")
            End If
            If IO.File.Exists(Application.StartupPath & "\SynchFile\" & _
                m_sProfileName.Replace("\", "").Replace("/", "") & "DD") = True Then
                IO.File.Delete(Application.StartupPath & "\SynchFile\" & _
                    m_sProfileName.Replace("\", "").Replace("/", "") & "DD")
            End If
        Catch ex As Exception
            ' Any IO failure is reported through the modal error form instead of being thrown to
            ' the caller.
            Dim frmError As New frmSendError
            With frmError
                .FormNameForBug = "cSynchControls.vb"
                .SubroutineNameForBug = "DeleteTempFiles"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmError.ShowDialog(Me)
        End Try
    End Function

    Private Sub pnlSynchBottom_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
                                        Handles pnlSynchBottom.Resize
        lstSynchQueueResize()
    End Sub

    Private Sub btnStopSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                    Handles btnStopSynch.Click
        ' Passes False as the second argument along with this profile's name.
        gfrm_main.objMainSynchThread.stopSynchronization(m_sProfileName, False)
    End Sub

    Public Property EnableStop() As Boolean
        Get
            Return btnStopSynch.Enabled
        End Get
        Set(ByVal Value As Boolean)
            btnStopSynch.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' False clears the label; True restores SYNCH_HELP_TEXT.
    ''' </summary>
    Public Function HideHelpText(ByVal bdisplay As Boolean)
        If bdisplay = False Then
            lblsynchhelp.Text = ""
        Else
            lblsynchhelp.Text = SYNCH_HELP_TEXT
        End If
    End Function

    Private Function CheckForSmallFonts()
        Dim DesktophWnd As IntPtr
        Dim hDesktopDC As IntPtr
        Dim iScreenDpiX As Integer
        DesktophWnd = GetDesktopWindow()
        hDesktopDC = GetDC(DesktophWnd)
        ' The value read into iScreenDpiX feeds the twip ratio. Example: 96 gives 1440/96 = 15
        ' twips per pixel; a zero would divide by zero, and floating division yields Infinity.
        iScreenDpiX = GetDeviceCaps(hDesktopDC, 88)
        TwipsPerPixelX = 1440 / iScreenDpiX
        ' The desktop DC obtained by GetDC is released here, so each call returns the handle it
        ' took.
        ReleaseDC(DesktophWnd, hDesktopDC)
    End Function

    Private TwipsPerPixelX As Single

End Class
End Namespace
