Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMProfileFunctions.modProfile

' The file manager of the main window for the file manager tests: a profile written through the
' program's own profile code (modProfile.ProfileWrite) and added to the Profiles pane as the main
' window adds one that the New Profile wizard wrote; the file manager opened from the toolbar, its
' buttons and menus clicked through the main window's handlers, its lists read and selected.
Public NotInheritable Class FileManagerHost

    Private Const ALL As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' A field of the program that is not public (a WithEvents field is a property).
    Public Shared Function Field(ByVal o As Object, ByVal s As String) As Object
        Dim oField As FieldInfo = o.GetType().GetField(s, ALL)
        If oField IsNot Nothing Then Return oField.GetValue(o)
        Return o.GetType().GetProperty(s, ALL).GetValue(o, Nothing)
    End Function

    Public Shared Sub SetField(ByVal o As Object, ByVal s As String, ByVal oValue As Object)
        o.GetType().GetField(s, ALL).SetValue(o, oValue)
    End Sub

    Public Shared Function CallPrivate(ByVal o As Object, ByVal s As String, ParamArray a() As Object) As Object
        Return ProgramHost.CallPrivate(o, s, a)
    End Function

    ' Selects the profile in the Profiles pane and clicks the File Manager toolbar button; returns
    ' the file manager that the main window opened in its new tab.
    Public Shared Function Open(ByVal sDesc As String) As cFMControls
        Return ProgramHost.UI(Function()
                                  For Each oNode As TreeNode In gfrm_main.trvProfiles.Nodes.Item(1).Nodes
                                      If oNode.Text = sDesc Then gfrm_main.trvProfiles.SelectedNode = oNode
                                  Next
                                  CallPrivate(gfrm_main, "toolbar1_ButtonClick", gfrm_main.ToolBar1, New ToolBarButtonClickEventArgs(gfrm_main.tbFileManager))
                                  Return Current()
                              End Function)
    End Function

    ' The file manager of the selected tab, as the main window's menus and toolbar reach it.
    Public Shared Function Current() As cFMControls
        Return DirectCast(Field(gfrm_main, "oFMControls"), cFMControls)
    End Function

    ' A local folder with two files and a sub-folder holding one, and a remote folder alike; a
    ' profile on both, and its file manager opened.
    Public Shared Function OpenOnNewFolders(ByVal sName As String, ByRef sLocal As String, ByRef sRemoteLocal As String) As cFMControls
        ' Under a parent of their own, which the tests list when they go up from the profile's
        ' folder (the temp folder itself changes under other programs), and named as the remote
        ' folder is, which automatic navigation matches.
        sLocal = Path.Combine(Path.GetTempPath(), "j-filemgr", sName & "-" & Guid.NewGuid().ToString("N").Substring(0, 8), "j-filemgr-" & sName)
        Directory.CreateDirectory(sLocal)
        File.WriteAllText(Path.Combine(sLocal, "a.txt"), "local a")
        File.WriteAllText(Path.Combine(sLocal, "b.txt"), "local b")
        Directory.CreateDirectory(Path.Combine(sLocal, "lsub"))
        File.WriteAllText(Path.Combine(sLocal, "lsub", "c.txt"), "local c")
        Dim sRemote As String = ProgramHost.RemoteFolder("j-filemgr-" & sName)
        sRemoteLocal = ProgramHost.FtpRoot & sRemote
        File.WriteAllText(Path.Combine(sRemoteLocal, "r.txt"), "remote r")
        File.WriteAllText(Path.Combine(sRemoteLocal, "s.txt"), "remote s")
        Directory.CreateDirectory(Path.Combine(sRemoteLocal, "rsub"))
        File.WriteAllText(Path.Combine(sRemoteLocal, "rsub", "t.txt"), "remote t")
        Process.Start("chmod", "-R 777 """ & sRemoteLocal & """").WaitForExit()
        ' The unregistered copy opens a file manager on the first automated transfer profile only
        ' (frmMain.CheckForLimit); BackupHost.NewProfile puts the new one first.
        Return Open(BackupHost.NewProfile("jfm " & sName, sLocal, sRemote))
    End Function

    Public Shared Function LocalList(ByVal oFM As cFMControls) As ListView
        Return DirectCast(Field(oFM, "lstFMLocal"), ListView)
    End Function

    Public Shared Function RemoteList(ByVal oFM As cFMControls) As ListView
        Return DirectCast(Field(oFM, "lstFMRemote"), ListView)
    End Function

    ' The names a list shows.
    Public Shared Function Names(ByVal oList As ListView) As String()
        Return ProgramHost.UI(Function() oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Function

    ' The names a list shows, folders first, each kind in name order (the local list shows them
    ' in the order that the file system gives).
    Public Shared Function Sorted(ByVal oList As ListView) As String()
        Return ProgramHost.UI(Function() oList.Items.Cast(Of ListViewItem).OrderBy(Function(i) If(i.SubItems(2).Text = "File Folder", 0, 1)).ThenBy(Function(i) i.Text, StringComparer.Ordinal).Select(Function(i) i.Text).ToArray())
    End Function

    ' Each item of the list as "name:mark" (its state image: 0 upload, 1 download, 2 delete, -1
    ' none).
    Public Shared Function States(ByVal oList As ListView) As String()
        Return ProgramHost.UI(Function() oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.StateImageIndex).ToArray())
    End Function

    ' The selected names of a list, in name order.
    Public Shared Function Selected(ByVal oList As ListView) As String()
        Return ProgramHost.UI(Function() oList.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray())
    End Function

    ' Gives the list the focus as a click on it does, and selects the named items.
    Public Shared Sub SelectItems(ByVal oFM As cFMControls, ByVal oList As ListView, ParamArray sNames() As String)
        ProgramHost.UI(Sub()
                           CallPrivate(oFM, If(oList Is LocalList(oFM), "lstFMLocal_Enter", "lstFMRemote_Enter"), oList, EventArgs.Empty)
                           For Each oItem As ListViewItem In oList.Items
                               oItem.Selected = sNames.Contains(oItem.Text)
                           Next
                       End Sub)
    End Sub

    ' Clicks a button of the main window's file manager toolbar.
    Public Shared Sub ToolBar(ByVal sButton As String)
        ProgramHost.UI(Sub()
                           Dim oButton As ToolBarButton = DirectCast(Field(gfrm_main, sButton), ToolBarButton)
                           CallPrivate(gfrm_main, "tlbFileManager_ButtonClick", Field(gfrm_main, "tlbFileManager"), New ToolBarButtonClickEventArgs(oButton))
                       End Sub)
    End Sub

    ' Clicks a menu item (of the main window or of the file manager's context menus).
    Public Shared Sub Menu(ByVal oOwner As Object, ByVal sItem As String)
        ProgramHost.UI(Sub() DirectCast(Field(oOwner, sItem), MenuItem).PerformClick())
    End Sub

    ' Waits until the file manager's transfer threads have ended.
    Public Shared Sub WaitTransfer(ByVal oFM As cFMControls, Optional ByVal iSeconds As Integer = 60)
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Thread.Sleep(300)
        Do
            Dim bBusy As Boolean = ProgramHost.UI(Function()
                                                      For Each sThread As String In {"m_oDirectTransferThread", "m_threadDataTransfer", "threadFileOpen"}
                                                          Dim t As Thread = DirectCast(Field(oFM, sThread), Thread)
                                                          If t IsNot Nothing AndAlso t.IsAlive Then Return True
                                                      Next
                                                      Return False
                                                  End Function)
            If Not bBusy Then Exit Do
            If Date.Now > dtEnd Then Throw New TimeoutException("The file manager's transfer did not end")
            Thread.Sleep(200)
        Loop
        ProgramHost.UI(Sub() Application.DoEvents())
    End Sub

    ' A key pressed on a list (Enter, Back, Delete), as its KeyDown handler gets it.
    Public Shared Sub Key(ByVal oFM As cFMControls, ByVal oList As ListView, ByVal eKey As Keys)
        ProgramHost.UI(Sub() CallPrivate(oFM, If(oList Is LocalList(oFM), "lstFMLocal_KeyDown", "lstFMRemote_KeyDown"), oList, New KeyEventArgs(eKey)))
    End Sub

    ' Answers the next program message (frmAutoSizeMessage) with the named button (btnYes, btnNo,
    ' btnOk) and returns its text through sText once answered.
    Public Shared Sub AnswerMessage(ByVal sButton As String, Optional ByVal oTexts As List(Of String) = Nothing)
        ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(f)
                                                         If oTexts IsNot Nothing Then oTexts.Add(f.lblResizeTest.Text)
                                                         DirectCast(Field(f, sButton), Button).PerformClick()
                                                     End Sub)
    End Sub

    ' Clicks a button of a window, on the window's own thread (the file manager asks its overwrite
    ' questions on its transfer thread). The file manager asks its next question in the same
    ' window, so the window is taken as not answered yet once this answer is handled.
    Public Shared Sub Click(ByVal oForm As Form, ByVal sButton As String)
        Dim oButton As Button = DirectCast(Field(oForm, sButton), Button)
        oForm.BeginInvoke(New MethodInvoker(Sub()
                                                oButton.PerformClick()
                                                gfrm_main.BeginInvoke(New MethodInvoker(Sub() oForm.Tag = Nothing))
                                            End Sub))
    End Sub

    ' Starts a drag of the list's selection as its ItemDrag handler does, and lets it go with
    ' Escape (a key message posted to Mono's drag loop, which DoDragDrop runs until then).
    Public Shared Sub DragAndLetGo(ByVal oFM As cFMControls, ByVal oList As ListView)
        ProgramHost.UI(Sub()
                           Dim oXplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
                           Dim oMsg As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
                           oList.BeginInvoke(New MethodInvoker(Sub() oXplat.GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static, Nothing, {GetType(IntPtr), oMsg, GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {oList.Handle, [Enum].ToObject(oMsg, &H100), New IntPtr(Keys.Escape), IntPtr.Zero})))
                           CallPrivate(oFM, If(oList Is LocalList(oFM), "lstFMLocal_ItemDrag", "lstFMRemote_ItemDrag"), oList, New ItemDragEventArgs(MouseButtons.Left))
                       End Sub)
    End Sub

    ' Types a new label into the list's in-place editor that BeginEdit opened and ends the edit
    ' as Enter does (Mono's ListView: the editor of its item control, then LabelEditFinished).
    Public Shared Sub TypeLabel(ByVal oList As ListView, ByVal sText As String)
        ProgramHost.UI(Sub()
                           Dim oItems As Object = GetType(ListView).GetField("item_control", ALL).GetValue(oList)
                           Dim oBox As TextBox = DirectCast(oItems.GetType().GetField("edit_text_box", ALL).GetValue(oItems), TextBox)
                           oBox.Text = sText
                           oItems.GetType().GetMethod("LabelEditFinished", ALL).Invoke(oItems, {oBox, EventArgs.Empty})
                       End Sub)
    End Sub

    ' Types a path into the combo (cmbLocal or cmbRemote) and presses Enter.
    Public Shared Sub TypePath(ByVal oFM As cFMControls, ByVal sCombo As String, ByVal sPath As String)
        ProgramHost.UI(Sub()
                           Dim oCombo As ComboBox = DirectCast(Field(oFM, sCombo), ComboBox)
                           oCombo.Text = sPath
                           CallPrivate(oFM, sCombo & "_KeyDown", oCombo, New KeyEventArgs(Keys.Enter))
                       End Sub)
    End Sub

    ' The main window's status bar: count, size and pane of the file manager's selection.
    Public Shared Function StatusBar() As String
        Return ProgramHost.UI(Function() String.Join("|", gfrm_main._statusBar.Panels.Cast(Of StatusBarPanel).Take(3).Select(Function(p) p.Text)))
    End Function

    ' The text that the combo (cmbLocal or cmbRemote) shows.
    Public Shared Function ComboText(ByVal oFM As cFMControls, ByVal sCombo As String) As String
        Return ProgramHost.UI(Function() DirectCast(Field(oFM, sCombo), ComboBox).Text)
    End Function

    ' A row of the local address drop-down as the file manager's DrawItem handler draws it, onto a
    ' bitmap (as PNG in Base64).
    Public Shared Function LocalComboRow(ByVal oFM As cFMControls, ByVal iIndex As Integer) As String
        Return ProgramHost.UI(Function()
                                  Dim oCombo As ComboBox = DirectCast(Field(oFM, "cmbLocal"), ComboBox)
                                  Using oBitmap As New Drawing.Bitmap(oCombo.Width, oCombo.ItemHeight), g As Drawing.Graphics = Drawing.Graphics.FromImage(oBitmap), oPng As New MemoryStream
                                      CallPrivate(oFM, "cmbLocal_DrawItem", oCombo, New DrawItemEventArgs(g, oCombo.Font, New Drawing.Rectangle(0, 0, oBitmap.Width, oBitmap.Height), iIndex, DrawItemState.None))
                                      oBitmap.Save(oPng, Drawing.Imaging.ImageFormat.Png)
                                      Return Convert.ToBase64String(oPng.ToArray())
                                  End Using
                              End Function)
    End Function

    ' Closes the file manager's tab as its close button does.
    Public Shared Sub Close(ByVal oFM As cFMControls)
        ProgramHost.UI(Sub()
                           Dim oFiller As Object = Field(gfrm_main, "_filler")
                           CallByName(oFiller, "SelectedTab", CallType.Let, oFM.m_oTabPage)
                           CallPrivate(gfrm_main, "_filler_ClosePressed", oFiller, EventArgs.Empty)
                       End Sub)
    End Sub
End Class
