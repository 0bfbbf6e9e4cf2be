Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports AutoFTPManager
Imports AutoFTPManager.AFMProfileFunctions

' Helpers of the profile tests: the test thread drives the program's windows on the UI thread,
' posting a click that opens a modal window so that the test goes on while the window is open.
Friend Module ProfileSupport
    ' Runs the action on the UI thread later, without waiting for it (a click that opens a modal
    ' window); the returned event is set when the action has ended.
    Function Post(ByVal oAction As Action) As ManualResetEvent
        Dim oDone As New ManualResetEvent(False)
        ProgramHost.UI(Sub() gfrm_main.BeginInvoke(Sub()
                                                       Try
                                                           oAction()
                                                       Finally
                                                           oDone.Set()
                                                       End Try
                                                   End Sub))
        Return oDone
    End Function

    ' Waits for a posted action to end.
    Sub WaitDone(ByVal oDone As ManualResetEvent, Optional ByVal iSeconds As Integer = 60)
        If Not oDone.WaitOne(iSeconds * 1000) Then Throw New TimeoutException("The command did not end")
    End Sub

    ' The next window of type TForm that is shown.
    Function WaitShown(Of TForm As Form)() As TForm
        Dim oForm As TForm = Nothing
        ProgramHost.WhenShown(Of TForm)(Sub(f) oForm = f)
        ProgramHost.WaitAnswered()
        Return oForm
    End Function

    ' Waits until the window is closed or hidden.
    Sub WaitClosed(ByVal oForm As Form, Optional ByVal iSeconds As Integer = 60)
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        While ProgramHost.UI(Function() Not oForm.IsDisposed AndAlso oForm.Visible)
            If Date.Now > dtEnd Then Throw New TimeoutException(oForm.GetType().Name & " did not close")
            Thread.Sleep(100)
        End While
    End Sub

    ' Answers the next message of the program's catalogue (frmAutoSizeMessage) with the given
    ' button; the returned function gives its text once it has been answered.
    Function Answer(Optional ByVal eAnswer As DialogResult = DialogResult.OK) As Func(Of String)
        Dim sText As String = Nothing
        ProgramHost.WhenShown(Of frmAutoSizeMessage)(
            Sub(m)
                sText = m.lblResizeTest.Text
                Select Case eAnswer
                    Case DialogResult.Yes : m.btnYes.PerformClick()
                    Case DialogResult.No : m.btnNo.PerformClick()
                    Case Else : m.btnOk.PerformClick()
                End Select
            End Sub)
        Return Function() sText
    End Function

    ' The catalogue's text of a message, with %1 filled.
    Function MessageText(ByVal eMessage As AFM_Message.AFM_Messages, Optional ByVal sFirst As String = "") As String
        Return AFM_Message.cAFM_Msg_Manager.GetString(eMessage).Replace("%1", sFirst).Replace("%2", "").Trim()
    End Function

    ' Closes the next message box of VB's MsgBox (the runtime's own message box form) and returns
    ' its text.
    Function CloseMsgBox(Optional ByVal iSeconds As Integer = 60) As String
        Dim dtEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do
            Dim sText As String = ProgramHost.UI(
                Function()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                            Dim oField As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            Dim s As String = CStr(oField.GetValue(f))
                            f.Close()
                            Return s
                        End If
                    Next
                    Return Nothing
                End Function)
            If sText IsNot Nothing Then Return sText
            If Date.Now > dtEnd Then Throw New TimeoutException("No message box")
            Thread.Sleep(100)
        Loop
    End Function

    ' Clicks a button of a tool bar of the form (its ButtonClick handler).
    Sub ClickToolBar(ByVal f As Form, ByVal oToolBar As ToolBar, ByVal iButton As Integer)
        ProgramHost.UI(Sub() ProgramHost.CallPrivate(f, oToolBar.Name & "_ButtonClick", oToolBar, New ToolBarButtonClickEventArgs(oToolBar.Buttons(iButton))))
    End Sub

    ' Waits for the tree node that the function finds, ticks it without selecting it (a click on
    ' its check box) and clicks Add of the ignore or include form.
    Sub CheckAndAdd(ByVal f As Form, ByVal oFind As Func(Of TreeNode))
        Dim oNode As TreeNode = Nothing
        Dim dtEnd As Date = Date.Now.AddSeconds(30)
        While oNode Is Nothing
            If Date.Now > dtEnd Then Throw New TimeoutException("The entry is not listed")
            Thread.Sleep(100)
            oNode = ProgramHost.UI(oFind)
        End While
        ProgramHost.UI(Sub() oNode.Checked = True)
        Assert.True(ProgramHost.UI(Function() oNode.Checked))
        Dim oToolBar As ToolBar = ProgramHost.UI(Function() CType(f.Controls.Find("tlbOperation", True)(0), ToolBar))
        ClickToolBar(f, oToolBar, 0)
    End Sub

    ' Fills the wizard's server page for the local FTP server.
    Sub FillServerPage(ByVal w As frmNewProfileWizard, ByVal sName As String, ByVal sLocal As String, ByVal sRemote As String)
        ProgramHost.UI(Sub()
                           w.txtProfileDesc.Text = sName
                           w.txtHostName.Text = ProgramHost.FtpHost
                           w.txtServerPort.Text = ProgramHost.FtpPort.ToString()
                           w.txtUserName.Text = ProgramHost.FtpUser
                           w.txtPassword.Text = ProgramHost.FtpPassword
                           w.txtLocalFolder.Text = sLocal
                           w.txtRemoteFolder.Text = sRemote
                       End Sub)
    End Sub

    ' The profile node of that name under the root (0 quick connect, 1 automated transfer).
    Function ProfileNode(ByVal iRoot As Integer, ByVal sName As String) As TreeNode
        Return ProgramHost.UI(Function() gfrm_main.trvProfiles.Nodes(iRoot).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = sName))
    End Function

    ' The remote folder dialog's node of the server's folder of that name, once the dialog's first
    ' listing has ended: a folder expanded while a listing runs is refused.
    Function FirstListedFolder(ByVal r As frmRemoteFolder, ByVal sName As String) As TreeNode
        Dim oFolder As TreeNode = Nothing
        Dim dtEnd As Date = Date.Now.AddSeconds(30)
        While (oFolder Is Nothing OrElse CType(FileManagerHost.Field(r, "thdGetHierarchy"), Thread).IsAlive) AndAlso Date.Now < dtEnd
            Thread.Sleep(200)
            oFolder = ProgramHost.UI(Function() If(r.trvRemote.Nodes.Count = 0, Nothing, r.trvRemote.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = sName)))
        End While
        Return oFolder
    End Function

    ' The stored profile of that name, read back from Data\Profiles.WUM.
    Function StoredProfile(ByVal sName As String) As modProfile.udtProfileRec
        Return ProgramHost.UI(Function() modProfile.ProfileRead(modProfile.GetProfileNameForDesc(sName)))
    End Function

    ' Creates an automated transfer profile through File > New Profile (the unregistered copy
    ' allows one: the ones that earlier tests left are deleted first), first operation none.
    Function NewAutomatedProfile(ByVal sName As String, ByVal sLocal As String, ByVal sRemote As String) As TreeNode
        ProgramHost.Start()
        DeleteProfiles(1)
        Dim oDone As ManualResetEvent = Post(Sub() gfrm_main.mnuFileNewProfile.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        ProgramHost.UI(Sub() w.OptAutomation.Checked = True)
        ProgramHost.UI(Sub() w.btnNext.PerformClick())
        FillServerPage(w, sName, sLocal, sRemote)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)
        Return ProfileNode(1, sName)
    End Function

    ' Creates a quick connect profile through File > Quick Connect, first operation none.
    Function NewQuickConnectProfile(ByVal sName As String, ByVal sLocal As String, ByVal sRemote As String) As TreeNode
        Dim oDone As ManualResetEvent = Post(Sub() gfrm_main.mnuFileQuickConnect.PerformClick())
        Dim w As frmNewProfileWizard = WaitShown(Of frmNewProfileWizard)()
        FillServerPage(w, sName, sLocal, sRemote)
        ProgramHost.UI(Sub() w.optNone.Checked = True)
        ProgramHost.UI(Sub() w.btnFinish.PerformClick())
        WaitDone(oDone)
        Return ProfileNode(0, sName)
    End Function

    ' Closes the windows that a test left open over the main window, the last opened first (a
    ' failed test must not leave a modal window that keeps the test run from ending).
    Sub CloseWindows()
        Dim dtEnd As Date = Date.Now.AddSeconds(20)
        Do
            Dim bClosed As Boolean = ProgramHost.UI(
                Function()
                    Dim oOpen As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f IsNot gfrm_main)
                    If oOpen Is Nothing Then Return False
                    oOpen.BeginInvoke(New MethodInvoker(AddressOf oOpen.Close))
                    Return True
                End Function)
            If Not bClosed OrElse Date.Now > dtEnd Then Return
            Thread.Sleep(200)
        Loop
    End Sub

    ' Fills the Profiles tree and list again from Data\Profiles.WUM, as the main window does when
    ' it starts (on the UI thread).
    Sub ReloadProfiles()
        CType(GetType(frmMain).GetField("_lstProfile", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(gfrm_main), ListView).Items.Clear()
        gfrm_main.trvProfiles.Nodes(0).Nodes.Clear()
        ProgramHost.CallPrivate(gfrm_main, "FillQuickConnectList")
        ProgramHost.CallPrivate(gfrm_main, "FillProfileList")
        modProfile.BuildProfRedirectHash()
    End Sub

    ' Deletes every profile under the root through the program's Delete Profile command.
    Sub DeleteProfiles(ByVal iRoot As Integer)
        Do
            Dim oNode As TreeNode = ProgramHost.UI(Function() gfrm_main.trvProfiles.Nodes(iRoot).FirstNode)
            If oNode Is Nothing Then Return
            DeleteProfile(oNode)
            If ProgramHost.UI(Function() oNode.TreeView IsNot Nothing) Then Throw New InvalidOperationException("The profile " & oNode.Text & " was not deleted")
        Loop
    End Sub

    ' Profile > Delete Profile on the node: Yes to the question, OK to a refusal.
    Sub DeleteProfile(ByVal oNode As TreeNode)
        ProgramHost.UI(Sub() gfrm_main.trvProfiles.SelectedNode = oNode)
        Dim oDone As ManualResetEvent = Post(Sub() gfrm_main.mnuEditProfDel.PerformClick())
        Dim dtEnd As Date = Date.Now.AddSeconds(60)
        While Not oDone.WaitOne(100)
            If Date.Now > dtEnd Then Throw New TimeoutException("Delete Profile did not end")
            ProgramHost.UI(Sub()
                               For Each m As frmAutoSizeMessage In Application.OpenForms.OfType(Of frmAutoSizeMessage)().Where(Function(f) f.Visible).ToArray()
                                   If m.btnYes.Visible Then m.btnYes.PerformClick() Else m.btnOk.PerformClick()
                               Next
                           End Sub)
        End While
    End Sub
End Module
