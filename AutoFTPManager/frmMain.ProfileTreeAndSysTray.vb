Imports System.Threading
Imports Microsoft.Win32

Imports AutoFTPManager.AFMControls
Imports AutoFTPManager.AFMFileManagerFunctions.ModRemoteChange
Imports AutoFTPManager.AFMFileManagerFunctions.modFirstInstance
Imports AutoFTPManager.AFMFormFunctions
Imports AutoFTPManager.AFMEncDesc
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMStringFunctions
Imports AutoFTPManager.AFMQuickConnectFunctions
Imports AutoFTPManager.AFMSynchronization
Imports AutoFTPManager.AFMSynchronization.modScheduler
Imports AutoFTPManager.AFMSynchronization.modSynchFunctns
Imports AutoFTPManager.AFMSynchronization.modThreading
Imports AutoFTPManager.AFMUtilityFunctions
Imports AutoFTPManager.AFMMessages.modAFMMessages
Imports Crownwood.Magic.Common

Namespace AutoFTPManager
Partial Public Class frmMain
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Lays each transfer's percent label and bar into column 1 of lstProfile, then rescales the
   ''' filled picture to the current percentage. For example, a column 1 width of 232 gives a
   ''' 32-pixel label and a 200-pixel bar.
   ''' </summary>
   Private Function modifyProgressLength()
      Dim i As Integer
      Try
         If Not arUdtSynch Is Nothing Then
            For i = 0 To arUdtSynch.Length - 1
               ' Positions are taken from the first row of lstProfile. With an empty list,
               ' Items.Item(0) throws, and the Catch leaves every label unchanged.
               arUdtSynch(i).lblProgress.Left = Me.lstProfile.Items.Item(0).Bounds.Left + Me.lstProfile.Columns(0).Width + 32
               arUdtSynch(i).lblTextProgress.Left = Me.lstProfile.Items.Item(0).Bounds.Left + Me.lstProfile.Columns(0).Width

               arUdtSynch(i).lblTextProgress.Width = 32
               arUdtSynch(i).lblProgress.Width = Me.lstProfile.Columns(1).Width - 32
               ' Entries with no total length yet are skipped, which also avoids dividing by zero.
               ' Their bar keeps its previous width.
               If Not arUdtSynch(i).lTotalLength = 0 Then
                  lLength = (100 * arUdtSynch(i).lTotalDone) / arUdtSynch(i).lTotalLength
                  If lLength > 100 Then lLength = 100
                  arUdtSynch(i).picProgress.Width = lLength * arUdtSynch(i).lblProgress.Width / 100
               End If
            Next
         End If

      Catch ex As Exception
      End Try
   End Function

   ''' <summary>
   ''' Reports transferred bytes for a profile. Profiles run by oThreading show a percentage capped
   ''' at 99 in their list row. Others first update their arUdtSynch bar, capped at 100. Both paths
   ''' then update the row and the profile's status bar.
   ''' </summary>
   Public Function mBytesArrived(ByVal szProfile As String, ByVal lLastBytes As Long, Optional ByVal szSpd As String = "", Optional ByVal szCmt As String = "")
      ' Stored before any lookup, so these fields hold the latest report even when the profile is
      ' not found.
      szSpeed = szSpd
      szComment = szCmt

      Dim iOperatingIndex As Integer
      iOperatingIndex = oThreading.GetIndexOfProfile(szProfile)

      Dim iIdxProf As Integer
      If Not iOperatingIndex = -1 Then
         ' Every path after WaitOne must call ReleaseMutex on this same thread, because a Mutex
         ' belongs to the thread that acquired it.
         oSynchMutex.WaitOne()
         If iOperatingIndex = -1 Then

            oSynchMutex.ReleaseMutex()
            Exit Function
         End If
         ' Percentage of bytes done. For example, 512 of 2048 bytes gives 25.
         If oThreading.oThreadInfos(iOperatingIndex).m_lTotBytes = 0 Then
            lLength = 0
         Else
            lLength = (100 * oThreading.oThreadInfos(iOperatingIndex).m_lTotDone) / oThreading.oThreadInfos(iOperatingIndex).m_lTotBytes
         End If
         ' Scheduler-driven progress stops at 99, so the row never reads 100% while bytes are
         ' still arriving. For example, 2048 of 2048 bytes shows 99%.
         If lLength >= 100 Then lLength = 99

         ' From here on, iOperatingIndex is a row index in lstP, not an index into oThreadInfos.
         iOperatingIndex = NewgetIndexOfProfileFromList(szProfile)
         If iOperatingIndex = -1 Then
            oSynchMutex.ReleaseMutex()
            Exit Function
         End If
         ' The row and status bar are written only when the speed or comment text changed, so
         ' repeated identical reports cause no redraw. On this path the percentage in column 1 is
         ' refreshed only together with them.
         If lstP.Items.Item(iOperatingIndex).SubItems(2).Text = szSpd And lstP.Items.Item(iOperatingIndex).SubItems(3).Text = szCmt Then
         Else
            lstP.Items.Item(iOperatingIndex).SubItems(1).Text = "Invoked by scheduler :" & lLength & "%"
            lstP.Items.Item(iOperatingIndex).SubItems(2).Text = szSpd
            lstP.Items.Item(iOperatingIndex).SubItems(3).Text = szCmt
            iIdxProf = getProfileControlsIndex(szProfile)
            If iIdxProf <> -1 Then
               Dim udtSynchControls As udtSynchControls
               udtSynchControls = arSynchControls(iIdxProf).GetProfileSynchControls

               arSynchControls(iIdxProf).iCnt = lLength
               udtSynchControls.m_oStatusBar.Panels(1).Text = "Speed : " & szSpd
               udtSynchControls.m_oStatusBar.Panels(2).Text = szCmt
               udtSynchControls.m_oStatusBar.Panels(2).ToolTipText = szCmt
               udtSynchControls.m_oStatusBar.Refresh()
            End If
         End If

         oSynchMutex.ReleaseMutex()
      Else
         If Not arUdtSynch Is Nothing Then
            oSynchMutex.WaitOne()
            Dim i As Integer
            i = getIndexOfProfile(szProfile)
            If i = -1 Then

               oSynchMutex.ReleaseMutex()
               Exit Function
            End If
            ' For example, 300 of 1200 bytes gives 25, and a 200-pixel label gets a 50-pixel bar.
            If arUdtSynch(i).lTotalLength = 0 Then
               lLength = 0
            Else
               lLength = (100 * arUdtSynch(i).lTotalDone) / arUdtSynch(i).lTotalLength
            End If
            If lLength > 100 Then lLength = 100
            arUdtSynch(i).picProgress.Width = lLength * arUdtSynch(i).lblProgress.Width / 100
            arUdtSynch(i).lblTextProgress.Text = CStr(lLength) & "%"
            iOperatingIndex = NewgetIndexOfProfileFromList(szProfile)
            If iOperatingIndex = -1 Then
               oSynchMutex.ReleaseMutex()
               Exit Function
            End If
            If lstP.Items.Item(iOperatingIndex).SubItems(2).Text = szSpd And lstP.Items.Item(iOperatingIndex).SubItems(3).Text = szCmt Then
            Else
               lstP.Items.Item(iOperatingIndex).SubItems(2).Text = szSpd
               lstP.Items.Item(iOperatingIndex).SubItems(3).Text = szCmt
               iIdxProf = getProfileControlsIndex(szProfile)
               If iIdxProf <> -1 Then
                  Dim udtSynchControls As udtSynchControls
                  udtSynchControls = arSynchControls(iIdxProf).GetProfileSynchControls

                  arSynchControls(iIdxProf).iCnt = lLength
                  udtSynchControls.m_oStatusBar.Panels(1).Text = "Speed : " & szSpd
                  udtSynchControls.m_oStatusBar.Panels(2).Text = szCmt
                  udtSynchControls.m_oStatusBar.Panels(2).ToolTipText = szCmt
                  udtSynchControls.m_oStatusBar.Refresh()
               End If
            End If
            oSynchMutex.ReleaseMutex()
         End If
      End If
   End Function

   ''' <summary>
   ''' Returns the first entry whose szSynchProfile equals szProfile, or -1 when arUdtSynch is
   ''' Nothing or nothing matches.
   ''' </summary>
   Public Shared Function getIndexOfProfile(ByVal szProfile As String) As Integer
      Dim i As Integer
      Dim sProfName As String

      If arUdtSynch Is Nothing Then Return -1
      For i = 0 To arUdtSynch.Length - 1
         sProfName = arUdtSynch(i).szSynchProfile
         If sProfName = szProfile Then
            Return i
         End If
      Next i
      Return -1
   End Function
   ''' <summary>
   ''' Compares against the row's display text as it stands.
   ''' </summary>
   Public Function getIndexOfProfileFromList(ByVal szProfile As String) As Integer
      Dim i As Integer
      For i = 0 To lstProfile.Items.Count - 1
         If lstProfile.Items.Item(i).Text = szProfile Then
            Return i
         End If
      Next i

      Return -1
   End Function
   ''' <summary>
   ''' Each row's text is mapped through GetProfileNameForDesc before comparing, so the caller
   ''' passes a profile name, not the description shown in the row.
   ''' </summary>
   Public Shared Function NewgetIndexOfProfileFromList(ByVal szProfile As String) As Integer
      Dim i As Integer
      For i = 0 To lstP.Items.Count - 1
         If AutoFTPManager.AFMProfileFunctions.modProfile.GetProfileNameForDesc(lstP.Items.Item(i).Text) = szProfile Then
            Return i
         End If
      Next i

      Return -1
   End Function

   '************************************************************************************
   'Routine Name	:   getSynchMainThreadObject
   'Input			:   
   'Output			:   None
   'Functionality	:	Returns	clsSynchThreading object
   'Special Logic used 		:
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			Name					Reason
   '************************************************************************************
   Public Function getSynchMainThreadObject() As clsSynchThreading
      Return objMainSynchThread
   End Function


   '************************************************************************************
   'Routine Name   :   trvProfiles_MouseDown
   'Input	 	   :  Nothing 
   'Output		   :   Nothing
   'Functionality  :   Event handler for mouse down event of treeview
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub trvProfiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvProfiles.MouseDown

      If _filler.SelectedTab.Title.ToLower.IndexOf("file manager") <> -1 Then
         disableFileManagerControls()
      End If

      'Get node under the mouse and select it
      If Not trvProfiles.GetNodeAt(New System.Drawing.Point(e.X, e.Y)) Is Nothing Then
         ' Selects the node under the cursor so a following context menu acts on it, because a
         ' TreeView does not move its selection on right-click. A click on empty space leaves the
         ' selection unchanged.
         trvProfiles.SelectedNode = trvProfiles.GetNodeAt(New System.Drawing.Point(e.X, e.Y))
      End If


   End Sub


   '************************************************************************************
   'Routine Name	: trvProfiles_AfterSelect		            
   'Input			: ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs
   'Output			: Nothing
   '					
   'Functionality	: Handler for aftetr select event for treeview
   'Special Logic used 		: 
   'Modification Log
   '-------------------------------------------------------------------------------------
   'Date			Name					Reason
   '************************************************************************************
   Private Sub trvProfiles_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvProfiles.AfterSelect
      Dim i As Integer
      Try
         'Enable and disable file manager controls

         Dim oTP As Crownwood.Magic.Controls.TabPage
         oTP = _filler.SelectedTab


         If oTP Is Nothing Then
            disableFileManagerControls()
            Return
         End If

         If trvProfiles.SelectedNode Is Nothing Then
            Return
         End If

         ' Tab titles start with "<profile> [". When the active tab is the selected profile's file
         ' manager, its controls are re-enabled unless oFMControls.m_bIsStartOfFilesPrev is set,
         ' and the rest of the handler is skipped.
         If oTP.Title.IndexOf(trvProfiles.SelectedNode.Text & " [") <> -1 Then
            If oTP.Title.IndexOf("File Manager") <> -1 Then
               If Not oFMControls.m_bIsStartOfFilesPrev Then
                  enableFileManagerControls()
                  oFMControls.EnableForSChange()
               End If
               Exit Sub
            End If

         End If

         If oTP.Title.ToLower.IndexOf("file manager") = -1 Then
            disableFileManagerControls()
         End If

         If Not trvProfiles.SelectedNode Is Nothing Then
            ' Nodes(0) holds quick connect profiles and Nodes(1) holds automation profiles,
            ' matching the ProfType chosen in cMnuProfProps_Click.
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
               QuickConnect_disableProfileActions()
            Else
               If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
                  QuickConnect_enableProfileActions()
               End If
            End If
         End If


         'If a file manager is open for selected profi
         ChangeStopEnablityForTransfer()

         'Returns the last focused tabpage
         oTP = _filler.SelectedTab
         'Check that it is not the over view page that is selected
         If Not oTP Is Nothing Then

            ' For a tab that is neither overview nor file manager, the profile name is the title
            ' text before "[". A title without "[" makes Substring throw, which the Catch reports.
            If Not oTP.Title.Trim.ToLower.IndexOf("overview") <> -1 And oTP.Title.Trim.ToLower.IndexOf("file manager") = -1 Then
               Dim szProf As String
               szProf = oTP.Title.Substring(0, oTP.Title.IndexOf("[")).Trim

               ' Stop is enabled only when the tab's profile exists under Nodes(1), the selected
               ' node is that profile, and its ImageIndex is 1. Every other case leaves Stop
               ' disabled.
               For i = 0 To trvProfiles.Nodes(1).GetNodeCount(False) - 1
                  If trvProfiles.Nodes(1).Nodes(i).Text = szProf Then
                     If trvProfiles.SelectedNode.ImageIndex = IMAGE_ACTIVE_PROFILE And trvProfiles.SelectedNode.Text.Trim = szProf Then
                        EnableStop(True)
                     Else
                        EnableStop(False)
                     End If
                     Exit For
                  Else
                     EnableStop(False)
                  End If
               Next i
            Else
               EnableStop(False)
            End If
         End If



         ' Runs after the tab check, so a running threaded operation other than getFileList turns
         ' Stop back on for the selected automation profile.
         If Not oThreading Is Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
               Dim iIndex As Integer
               iIndex = oThreading.GetIndexOfProfile(AutoFTPManager.AFMProfileFunctions.modProfile.GetProfileNameForDesc(trvProfiles.SelectedNode.Text))
               If iIndex > -1 Then
                  If Not oThreading.oThreadInfos(iIndex).m_iOperation = SyncronizeOptions.getFileList Then
                     'Synch is running
                     EnableStop(True)
                  End If
               End If
            End If
         End If

      Catch ex As Exception
         ' Any failure in the handler, including title parsing, is reported through frmSendError
         ' instead of propagating.
         Dim errDialog As New frmSendError()
         With errDialog
            .FormNameForBug = "frmmain"

            .SubroutineNameForBug = "trvProfiles_AfterSelect"
            .ErrDescriptionForBug = ex.Message
            .Errn = -1
            .ErrStacktrace = ex.StackTrace
            .Errp = ex.Source
         End With
         errDialog.ShowDialog()

      End Try

   End Sub


   '************************************************************************************
   'Routine Name	:   cMenuProfilesTree_Popup
   'Input			:   ByVal sender As Object, ByVal e As System.EventArgs
   'Output			:   Nothing
   'Functionality	:	Enables the popup menu items for the selected node
   'Special Logic used 		:
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			Name					Reason
   '************************************************************************************
   Private Sub cMenuProfilesTree_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMenuProfilesTree.Popup

      If trvProfiles.Visible = False Then
         DisableMenuItem()
         Return
      End If
      If (trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0)) Then
         DisableMenuItem()
         If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then
            EnableAutomationProfile()
            ' DisableMenuItem runs after EnableAutomationProfile, so everything it covers ends up
            ' disabled. Only New Profile is switched back on below.
            DisableMenuItem()
            cMnuNewProf.Enabled = True
            cMnuNewProf.Visible = True

            cMnuQuickConnect.Visible = False
            cMnuQuickConnect.Enabled = False
         Else
            EnableQuickConnectMenu()
            CMnuconvertquickconnect.Enabled = False
            cMnuFileManager.Enabled = False
            cMnuDelProf.Enabled = False
            cMnuProfProps.Enabled = False
            CMnuDuplicateProfile.Enabled = False
            cMnuQuickConnect.Visible = False
            cMnuQuickConnect.Enabled = False

            cMnuNewProf.Enabled = True
            cMnuNewProf.Visible = True
         End If
      Else

         If Not trvProfiles.SelectedNode Is Nothing Then
            If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
               EnableAutomationProfile()
            ElseIf trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
               EnableQuickConnectMenu()
               CMnuconvertquickconnect.Enabled = True
               MnuConvertAutomationProfile.Enabled = True
            End If
         End If


      End If
      If Not trvProfiles.SelectedNode Is Nothing Then
         If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
            cMnuConvert.Visible = False
         Else
            cMnuConvert.Visible = False
         End If

      End If
      ' Applied last, so these settings override what the branches above set for the two root
      ' nodes.
      If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Then

         mnuFileProfActionsPreview.Enabled = True
         mnuFileProfActionsSynch.Enabled = True
         cMnuFileManager.Enabled = True
         cMnuSynchr.Enabled = True
      ElseIf trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
         mnuEditProfProps.Enabled = False
         mnuEditProfDel.Enabled = False
         Mnuduplicateprofile.Enabled = False
         MnuConvertAutomationProfile.Enabled = False
         cMnuFileManager.Enabled = True
      End If



   End Sub

   '************************************************************************************
   'Routine Name   :   trvProfiles_KeyDown
   'Input	 	   :   sender As System.Object, e As System.Windows.Forms.KeyEventArgs 
   'Output		   :   Nothing
   'Functionality  :	 Event handler for key down event of treeview
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub trvProfiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvProfiles.KeyDown
      If _filler.SelectedTab.Title.ToLower.IndexOf("file manager") <> -1 Then
         disableFileManagerControls()
      End If

      ' Delete and Enter reuse the context-menu delete and double-click handlers, so the keyboard
      ' goes through the same checks as the mouse.
      If e.KeyCode = Keys.Delete Then
         cMnuDelProf_Click(cMnuDelProf, New EventArgs)
      ElseIf e.KeyCode = Keys.Enter Then
         trvProfiles_DoubleClick(trvProfiles, New EventArgs)
      End If


   End Sub

   '************************************************************************************
   'Routine Name   :   cMnuFileManager_Click
   'Input	 	   : ByVal sender As System.Object, ByVal e As System.EventArgs  
   'Output		   :   Nothing
   'Functionality  :   Event handler for click of file manager button from popup menu
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub cMnuFileManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuFileManager.Click
      ' Goes through the toolbar handler, so the menu and the toolbar share one code path.
      ToolBar1_ButtonClick(tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbFileManager))
   End Sub

   '************************************************************************************
   'Routine Name	   :   cMnuSynchr_Click
   'Input			   :   
   'Output			   :   Nothing
   'Functionality    :   
   'Special Logic    :   
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			Name					Reason
   '************************************************************************************
   Private Sub cMnuSynchr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuSynchr.Click
      ToolBar1_ButtonClick(tbSynchronize, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbSynchronize))
   End Sub
   '************************************************************************************
   'Routine Name   :   cmnSysTrayRestore_Click	
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs
   'Output		   :   Nothing
   'Functionality  :	 Restore the appliction
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub cmnSysTrayRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnSysTrayRestore.Click
      RestoreWindow()
   End Sub
   '************************************************************************************
   'Routine Name   :   cmnSysTrayExit_Click		
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs
   'Output		   :   Nothing
   'Functionality  :	 Exits the application from the tray icon
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub cmnSysTrayExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnSysTrayExit.Click
      ' The tray icon is disposed before exit so it leaves the notification area at once.
      SysTrayIcon.Dispose()
      System.Windows.Forms.Application.Exit()
   End Sub
   '************************************************************************************
   'Routine Name   :  RestoreWindow		
   'Input	 	   :   Nothing
   'Output		   :   Nothing
   'Functionality  :	 Restores the application
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub RestoreWindow()
      ' The window is always maximized on restore, whatever its size before it was hidden. The
      ' tray icon stays hidden while the window is shown.
      Me.Show()
      Me.Activate()
      Me.WindowState = FormWindowState.Maximized

      SysTrayIcon.Visible = False
   End Sub
   '************************************************************************************
   'Routine Name	:   sysTrayIcon_DoubleClick				
   'Input			:   Nothing
   'Output			:   Nothing
   'Functionality	:   Mousedown on systray icon 
   'Special Logic used 		:   Nothing
   'Modification Log
   '-------------------------------------------------------------------------------------
   'Date			Name					Reason 
   '************************************************************************************
   Private Sub sysTrayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysTrayIcon.DoubleClick
      RestoreWindow()


   End Sub
   '************************************************************************************
   'Routine Name   :   mnuSysTrayRestore_Click
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs 
   'Output		   :   Nothing
   'Functionality  :   Handlr when user wants to restore the application from systray 
   ' Icon via menu 'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub mnuSysTrayRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSysTrayRestore.Click
      RestoreWindow()
   End Sub
   '************************************************************************************
   'Routine Name   :   mnuSysTrayExit_Click		
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs
   'Output		   :   Nothing
   'Functionality  :	 Called wehn user wants to exit from systray icon
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub mnuSysTrayExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSysTrayExit.Click
      SysTrayIcon.Dispose()
      System.Windows.Forms.Application.Exit()
   End Sub
   '************************************************************************************
   'Routine Name   :   mnuToolsMinimize_Click			
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs
   'Output		   :   Nothing
   'Functionality  :	 Opions for minimize to system tray
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub mnuToolsMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsMinimize.Click


      ' The menu item does not toggle itself, so the check mark is flipped here and then saved.
      If mnuToolsMinimize.Checked = False Then
         mnuToolsMinimize.Checked = True
      Else
         mnuToolsMinimize.Checked = False
      End If
      If mnuToolsMinimize.Checked = True Then

         ' The path argument is the text "true" or "false". That string becomes the value read by
         ' WillMinimizeToSysTray().
         minimizeToSysTray("Minimize To SysTray", "true", True)
      Else
         minimizeToSysTray("Minimize To SysTray", "false", False)
      End If

   End Sub
   '************************************************************************************
   'Routine Name   :   minimizeToSysTray		
   'Input	 	   :   ByVal szAppName As String, ByVal szAppExePath As String, [Optional] ByVal bAllowAtStartup As Boolean = True
   'Output		   :   Nothing
   'Functionality  :	 Adds to or removes appication from registry so that it is minimized to the
   ''                 systray when the user closes it.
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function minimizeToSysTray(ByVal szAppName As String, ByVal szAppExePath As String, Optional ByVal bAllowAtStartup As Boolean = True)

      ' Nothing is saved when WillMinimizeToSysTray(szAppName) returns False. That happens only
      ' when it throws, for example when m_sRegPath does not exist under HKCU.
      If WillMinimizeToSysTray(szAppName) Then

         SetMinimizeToSysTray(szAppName, szAppExePath, bAllowAtStartup)
      Else
      End If

   End Function
   '************************************************************************************
   'Routine Name	   :   WillMinimizeToSysTray
   'Input			   :   ByVal app_name As String 				
   'Output			   :   Nothing
   'Functionality    :   Makes sure the value app_name exists in the application key.
   '                   Returns True unless an error occurs.
   '   
   'Special Logic used:  
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			 Name					 Reason
   '************************************************************************************
   Private Function WillMinimizeToSysTray(ByVal app_name As String) As Boolean
      ' When no subkey named app_name exists under m_sRegPath, a value of that name is set to
      ' "false", and the caller then writes over it. Returns False only when the registry access
      ' throws.
      Dim my_key As RegistryKey

      ' Check for the key's subkey name app_name.
      Try

         Dim parent_key As RegistryKey = Registry.CurrentUser.OpenSubKey(m_sRegPath, False)
         my_key = parent_key.OpenSubKey(app_name, False)
         parent_key.Close()

         If Not my_key Is Nothing Then
            my_key.Close()
         Else

            my_key = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
            my_key.SetValue(app_name, "false")
            my_key.Close()
         End If
         Return True
      Catch ex As Exception
         Return False
      End Try


   End Function

   '************************************************************************************
   'Routine Name	:   SetMinimizeToSysTray
   'Input			:   ByVal app_name As String, ByVal app_path As String,[Optional] ByVal run_at_startup as Boolean = True
   'Output			:   Nothing
   'Functionality	:   SetRunAtStartup setsthe values in the registrywhich is used
   'when the user chooses to minize the application to system tray  
   'Special Logic used:  
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			 Name					 Reason
   '************************************************************************************
   Private Sub SetMinimizeToSysTray(ByVal app_name As String, ByVal app_path As String, Optional ByVal run_at_startup As Boolean = True)
      Dim my_key As RegistryKey
      Dim sValue As String
      ' Save the application path.
      sValue = app_path


      Try
         ' Open the key for writing.
         my_key = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)

         ' Both branches write app_path, so run_at_startup does not change the stored value.
         If run_at_startup Then
            my_key.SetValue(app_name, app_path)
            my_key.Close()
         Else
            my_key.SetValue(app_name, app_path)
            my_key.Close()
         End If

      Catch ex As Exception
      End Try
   End Sub

   '************************************************************************************
   'Routine Name   : WillMinimizeToSysTray		
   'Input	 	   :   Nothing
   'Output		   :   Nothing
   'Functionality    :	Returns True if the key exists else False
   'Special Logic  :   False in exception handler
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function WillMinimizeToSysTray() As Boolean
      Dim my_key As RegistryKey

      ' Check for the value "Minimize To SysTray".
      Try
         my_key = Registry.CurrentUser.OpenSubKey(m_sRegPath, False)
         ' A missing value, the exact string "false", or a missing m_sRegPath key (which throws)
         ' all give False. Any other stored text gives True.
         If my_key.GetValue("Minimize To SysTray") Is Nothing Then
            my_key.Close()
            Return False
         Else
            If my_key.GetValue("Minimize To SysTray") = "false" Then
               my_key.Close()
               Return False
            Else
               my_key.Close()
               Return True
            End If
         End If
      Catch ex As Exception
         Return False

      End Try
   End Function
   '************************************************************************************
   'Routine Name   : mnuToolsAutoStart_Click 		
   'Input	 	   :   ByVal sender As System.Object, ByVal e As System.EventArgs
   'Output		   :   Nothing
   'Functionality    :	Runs application at startup
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Sub mnuToolsAutoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsAutoStart.Click


      If mnuToolsAutoStart.Checked = False Then
         mnuToolsAutoStart.Checked = True
      Else
         mnuToolsAutoStart.Checked = False
      End If
      If mnuToolsAutoStart.Checked = True Then

         ' The value name "Auto FTP Manager" must match the literal checked in WillRunAtStartup().
         ' The value holds the running executable's path.
         runAtStartup("Auto FTP Manager", System.Windows.Forms.Application.ExecutablePath, True)
      Else
         runAtStartup("Auto FTP Manager", System.Windows.Forms.Application.ExecutablePath, False)
      End If

   End Sub

   '************************************************************************************
   'Routine Name   :    runAtStartup
   'Input	 	   :   ByVal szAppName As String, ByVal szAppExePath As String,[Optional] ByVal bAllowAtStartup = True	
   'Output		   :   Nothing
   'Functionality  :	  runAtStartup adds to or removes appication from registry so that it is run automatically
   '                  when the user logs in.
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function runAtStartup(ByVal szAppName As String, ByVal szAppExePath As String, Optional ByVal bAllowAtStartup As Boolean = True)

      ' WillRunAtStartup creates the app_name subkey before any change. The removal path in
      ' SetRunAtStartup calls DeleteSubKey(app_name), which throws when that subkey is absent.
      If WillRunAtStartup(szAppName) Then
         SetRunAtStartup(szAppName, szAppExePath, bAllowAtStartup)
      Else
      End If

   End Function
   '************************************************************************************
   'Routine Name   :   WillRunAtStartup		
   'Input	 	   :   ByVal app_name As String
   'Output		   :   Nothing
   'Functionality    :	Creates the subkey app_name in the Run key if it is missing.
   '                  Returns True unless an error occurs.
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Private Function WillRunAtStartup(ByVal app_name As String) As Boolean
      Dim my_key As RegistryKey

      ' Check for the key's subkey name app_name.
      Try

         my_key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
         If my_key Is Nothing Then
            ' The Run key is created under HKCU when missing, so the subkey lookup below has a
            ' parent.
            Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            my_key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
         End If

         Dim run_key As RegistryKey = my_key
         my_key = run_key.OpenSubKey(app_name, False)
         run_key.Close()

         If Not my_key Is Nothing Then
            my_key.Close()
         Else
            ' Set Key name.
            my_key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            ' Windows starts programs from the values of the Run key, not from its subkeys. This
            ' subkey exists so the removal path has something to delete.
            my_key.CreateSubKey(app_name)
            my_key.Close()

         End If
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function

   '************************************************************************************
   'Routine Name	:   SetRunAtStartup
   'Input			:   ByVal app_name As String, ByVal app_path As String, [Optional] ByVal run_at_startup as Boolean = True
   'Output			:   Nothing
   'Functionality	:   SetRunAtStartup adds to or removes appication from registry
   '                  so that it is run automatically when the user logs in.
   'Special Logic used:  
   'Modification Log
   '------------------------------------------------------------------------------------
   'Date			 Name					 Reason
   '************************************************************************************
   Private Sub SetRunAtStartup(ByVal app_name As String, ByVal app_path As String, Optional ByVal run_at_startup As Boolean = True)
      Dim my_key As RegistryKey
      Dim sValue As String
      ' Save the application path.
      sValue = app_path


      Try
         ' Register this application to run at startup.
         ' Open the key for writing.
         my_key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

         If run_at_startup = True Then

            If Not my_key Is Nothing Then

               my_key.SetValue(app_name, app_path)
               my_key.Close()


            End If

         Else ' Do not run at startup. Remove the value if it exists.
            ' Removal is skipped when the value is absent, so switching off twice changes nothing.
            ' Removal deletes both the Run value and the subkey.
            If Not my_key.GetValue(app_name) Is Nothing Then
               my_key.DeleteValue(app_name)
               my_key.DeleteSubKey(app_name)

               my_key.Close()

            End If
         End If
      Catch ex As Exception
         ' Err.Number and Err.Description carry the caught exception here. The failure is shown in
         ' a message box instead of propagating.
         MsgBox(Err.Number & " " & Err.Description)
      End Try

   End Sub

   '************************************************************************************
   'Routine Name   :  WillRunAtStartup				
   'Input	 	   :   Nothing
   'Output		   :   Nothing
   'Functionality  :	Returns True if already set else False
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function WillRunAtStartup() As Boolean
      Dim my_key As RegistryKey

      ' Check for the value "Auto FTP Manager" in the Run key.
      Try
         my_key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
         If my_key Is Nothing Then
            'No Run key, so return False.
            Return False
         Else
            ' The name must be the same one that mnuToolsAutoStart_Click writes.
            If Not my_key.GetValue("Auto FTP Manager") Is Nothing Then
               my_key.Close()
               Return True
            Else
               my_key.Close()
               Return False
            End If
         End If
      Catch ex As Exception
         WillRunAtStartup = False
         my_key.Close()
      End Try
   End Function

   '************************************************************************************
   'Routine Name   :   getNavigationState	
   'Input	 	   :   Nothing
   'Output		   :   webviewnavigate
   'Functionality  :   Return the state of the Automatic navigation		
   'Special Logic  :   False in exception handling 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function getNavigationState() As Boolean
      Dim my_key As RegistryKey
      Dim bState As Boolean
      Try
         my_key = Registry.CurrentUser.OpenSubKey(m_sRegPath, False)
         If Not my_key.GetValue(m_sRegAutoNavigation) Is Nothing Then
            ' The stored string "True" or "False" is converted implicitly. Any other text makes
            ' the conversion throw, and the method returns False.
            bState = my_key.GetValue(m_sRegAutoNavigation)
            my_key.Close()
            Return bState
         Else
            my_key.Close()
            ' A missing value is written as False so later reads find it. A missing m_sRegPath key
            ' throws instead, and nothing is written.
            setAutomaticNavigationFlag(False)
            Return False
         End If

      Catch ex As Exception
         Return False
      End Try
   End Function

   '************************************************************************************
   'Routine Name   :    setAutomaticNavigationFlag			
   'Input	 	   :   ByVal bFlag As Boolean
   'Output		   :   Nothing
   'Functionality  :   Sets the Boolean flag in registry for TreeviewNavigate 
   'Special Logic  :   None 
   'Modification Log
   '	------------------------------------------------------------------------------------
   'Date			Name					Reason

   '************************************************************************************
   Public Function setAutomaticNavigationFlag(ByVal bFlag As Boolean)
      Dim my_key As RegistryKey
      Try
         my_key = Registry.CurrentUser.OpenSubKey(m_sRegPath, True)
         ' SetValue with a Boolean stores it as the string "True" or "False", not as a number.
         my_key.SetValue(m_sRegAutoNavigation, bFlag)
         my_key.Close()
      Catch ex As Exception

      End Try


   End Function

   ''' <summary>
   ''' Opens the property dialog for the selected quick connect or automation profile, then applies
   ''' a rename to the tree, the profile list and the redirect hash.
   ''' </summary>
   Private Sub cMnuProfProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfProps.Click
      Try
         Dim iIndex As Integer
         Dim szProfileDesc As String
         Dim oNode As System.Windows.Forms.TreeNode
         If trvProfiles.SelectedNode Is Nothing Then
            Exit Sub
         End If
         If trvProfiles.SelectedNode Is trvProfiles.Nodes(1) Or trvProfiles.SelectedNode Is trvProfiles.Nodes(0) Then
            AFMMessages.ShowMsgBox(AFM_Messages.IDS_NO_PROFILE, Me)
            Exit Sub
         End If
         ' Editing is refused while the profile is operating or explicitly activated, when
         ' IsSynchOrFileManagerClose returns False, or while oThreading reports a conflict. The
         ' checks run in this order, before any dialog opens.
         If objMainSynchThread.isProfileOpearting(AFMProfileFunctions.modProfile.GetProfileNameForDesc(trvProfiles.SelectedNode.Text)) Or modThreading.IsExplicitlyActivatedProfile(trvProfiles.SelectedNode.Text) Then

            AFMMessages.ShowMsgBox(AFM_Messages.IDS_ACTION_DISABLED_AS_CONFLICT, Me)
            Exit Sub
         End If
         If Not IsSynchOrFileManagerClose() Then
            Exit Sub
         End If
         If Not oThreading Is Nothing Then
            If oThreading.IsConflicting(AFMProfileFunctions.modProfile.GetProfileNameForDesc(trvProfiles.SelectedNode.Text)) Then
               AFMMessages.ShowMsgBox(AFM_Messages.IDS_ACTION_DISABLED_AS_CONFLICT, Me)
               Exit Sub
            End If
         End If
         ' DoEvents can run other queued handlers, so the selected node is captured only after it
         ' returns.
         Application.DoEvents()
         oNode = trvProfiles.SelectedNode
         szProfileDesc = oNode.Text.Trim
         iIndex = getIndexOfProfileRecord(oNode.Text)
         ' A node with no profile record gets no dialog, and nothing is changed.
         If iIndex = -1 Then Exit Sub
         AFMProfileFunctions.modProfile.g_iProfileRecordNumber = iIndex
         Dim frmProp As frmEditProfileProperties
         If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
            'Automation
            frmProp = New frmEditProfileProperties(oNode.Text, AFMProfileFunctions.ProfType.AutomationProfile)
         ElseIf trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
            'QuickConnect 
            frmProp = New frmEditProfileProperties(oNode.Text, AFMProfileFunctions.ProfType.QuickConnectProfile)
         End If

         frmProp.Text = "Modify Profile"
         ' On Cancel nothing is renamed. The node is reselected and the dialog is disposed.
         If frmProp.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            trvProfiles.SelectedNode = oNode
            frmProp.Dispose()
            GC.Collect()
            Exit Sub
         End If
         If trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(1) Then
            ' The list row is found by the old node text before oNode.Text is renamed; the next
            ' two lookups then find the same row by the new name. Moving the rename above this
            ' line would make the first lookup return -1.
            lstProfile.Items.Item(getIndexOfProfileFromList(oNode.Text)).Text = frmProp.m_sNewProfileName
            oNode.Text = frmProp.m_sNewProfileName
            lstProfile.Items.Item(getIndexOfProfileFromList(oNode.Text)).SubItems(5).Text = frmProp.txtLocalFolder.Text.Trim
            lstProfile.Items.Item(getIndexOfProfileFromList(oNode.Text)).SubItems(6).Text = frmProp.txtRemoteFolder.Text.Trim
            ' The redirect hash is rebuilt once the new name is in both the list row and the node.
            AFMProfileFunctions.modProfile.BuildProfRedirectHash()
            trvProfiles.SelectedNode = oNode
            Dim bProfileOpen As Boolean = False
            If bProfileOpen Then
               If AFMMessages.ShowMsgBoxWithOneString(AFM_Messages.ASK_FILE_MANAGER_PROPERTIES_MODIFIED, trvProfiles.SelectedNode.Text, Me) = MsgBoxResult.Yes Then
                  ToolBar1_ButtonClick(tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbFileManager))
               End If
            Else
               Dim bIsLicensedVersion As Boolean
               ' True for every automation profile except the first child of Nodes(1). For those,
               ' an unregistered copy calls CheckForLimit and stops here when it returns True. The
               ' first automation profile skips the registration check and goes straight to the
               ' file manager prompt.
               bIsLicensedVersion = (trvProfiles.SelectedNode.Text.Trim <> trvProfiles.Nodes(1).Nodes(0).Text.Trim)

               If bIsLicensedVersion And moduleReg.RegDoReg(0, moduleReg.RegCmd.RC_CHECKONLY) <> moduleReg.RegStatus.DR_REGISTERED Then
                  If CheckForLimit() Then
                     Exit Sub
                  End If
               Else
                  If AFMMessages.ShowMsgBoxWithOneString(AFM_Messages.ASK_FILE_MANAGER_PROPERTIES_MODIFIED, trvProfiles.SelectedNode.Text, Me) = MsgBoxResult.Yes Then
                     ToolBar1_ButtonClick(tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbFileManager))
                  End If
               End If
            End If
         ElseIf trvProfiles.SelectedNode.Parent Is trvProfiles.Nodes(0) Then
            trvProfiles.SelectedNode.Text = frmProp.m_sNewProfileName.Trim
            ' The trimmed names are compared case-sensitively, so editQuickConnect runs only on an
            ' actual rename. By then the node already carries the new name.
            If String.Compare(szProfileDesc.Trim, frmProp.m_sNewProfileName.Trim) <> 0 Then
               editQuickConnect(szProfileDesc.Trim(), frmProp.m_sNewProfileName.Trim())
            End If
            AFMProfileFunctions.modProfile.BuildProfRedirectHash()
            'Load the file manager directly
            ToolBar1_ButtonClick(tbFileManager, New System.Windows.Forms.ToolBarButtonClickEventArgs(tbFileManager))
         End If
         frmProp.Dispose()
         GC.Collect()
      Catch ex As Exception
         ' The runtime rethrows a ThreadAbortException at the end of the Catch anyway, so no error
         ' dialog is shown for it.
         If Not ex.GetType.Equals(GetType(System.Threading.ThreadAbortException)) Then
            Dim errDialog As New frmSendError()
            With errDialog
               .FormNameForBug = "frmMain"

               .SubroutineNameForBug = "cMnuProfProps_Click"
               .ErrDescriptionForBug = ex.Message
               .Errn = -1
               .ErrStacktrace = ex.StackTrace
               .Errp = ex.Source
            End With
            errDialog.ShowDialog(Me)

         End If
      End Try
   End Sub

End Class 'frmMain
End Namespace
