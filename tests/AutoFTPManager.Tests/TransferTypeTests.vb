' Drives the File Transfer Types dialogs and checks the transfer type that each mode gives a file
' name. Each dialog step calls ProgramHost.WhenShown with the answer for the next window of that
' type, then triggers the click that opens it, then calls ProgramHost.WaitAnswered. The second
' test adds a rule of its own and removes it again in its Finally block. It also switches back to
' Auto mode, so the three first-start rules and Auto mode are what follows.
Imports System.Runtime.Serialization
Imports AutoFTPManager

' Tools > File Transfer Types (frmAssociationManager, frmFileAssoc, modFileAssoc): the extension
' rules that choose ASCII or binary, and the Auto transfer mode that follows them.
Public Class TransferTypeTests

    ''' <summary>
    ''' Each row reads "name|extensions|type", from the list item's text and its first two
    ''' sub-items, e.g. "Plain logs|*.log,*.txt|ASCII".
    ''' </summary>
    Private Shared Function Rows(ByVal oManager As frmAssociationManager) As String()
        Return ProgramHost.UI(Function() oManager.lstAssociation.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToArray())
    End Function

    <Fact>
    Public Sub FileTransferTypesAreListedAddedEditedAndRemoved()
        ProgramHost.Start()
        Dim oManager As frmAssociationManager = Nothing
        ProgramHost.WhenShown(Of frmAssociationManager)(Sub(f) oManager = f)
        ' Queued with BeginInvoke, so the UI call returns before the menu's handler runs and the
        ' test thread can go on to wait for the dialog.
        ProgramHost.UI(Sub() gfrm_main.BeginInvoke(New MethodInvoker(Sub() gfrm_main.mnuToolsFileAssocs.PerformClick())))
        ProgramHost.WaitAnswered()
        Try
            ' A new user has the three rules that the program writes at its first start.
            Assert.Equal({"Image files|*.jpeg|BINARY", "Web documents|*.aspx,*.html|ASCII", "Video and audio files|*.wma,*.mpeg|BINARY"}, Rows(oManager))

            ProgramHost.WhenShown(Of frmFileAssoc)(Sub(f)
                                                       f.txtAssocName.Text = "Plain logs"
                                                       f.txtFileExt.Text = "*.log,*.txt"
                                                       ' Index 1 is the ASCII entry, as the row checked
                                                       ' below shows; index 0 below gives BINARY.
                                                       f.cmbTransferType.SelectedIndex = 1
                                                       f.cmdOk.PerformClick()
                                                   End Sub)
            ProgramHost.UI(Sub() oManager.btnAdd.PerformClick())
            ProgramHost.WaitAnswered()
            Assert.Equal("Plain logs|*.log,*.txt|ASCII", Rows(oManager).Last())

            Dim sLoaded As String = Nothing
            ProgramHost.WhenShown(Of frmFileAssoc)(Sub(f)
                                                       sLoaded = f.txtAssocName.Text & "|" & f.txtFileExt.Text & "|" & f.cmbTransferType.Text
                                                       f.txtAssocName.Text = "Server logs"
                                                       f.txtFileExt.Text = "*.log"
                                                       f.cmbTransferType.SelectedIndex = 0
                                                       f.cmdOk.PerformClick()
                                                   End Sub)
            ProgramHost.UI(Sub()
                               ' Row 3 is the fourth row, the rule just added after the three
                               ' first-start rules.
                               oManager.lstAssociation.Items(3).Selected = True
                               oManager.btnEdit.PerformClick()
                           End Sub)
            ProgramHost.WaitAnswered()
            Assert.Equal("Plain logs|*.log,*.txt|ASCII", sLoaded)
            Assert.Equal("Server logs|*.log|BINARY", Rows(oManager).Last())

            ' The delete asks through frmAutoSizeMessage before removing, and Yes lets it go on.
            ProgramHost.WhenShown(Of frmAutoSizeMessage)(Sub(f) f.btnYes.PerformClick())
            ProgramHost.UI(Sub()
                               oManager.lstAssociation.Items(3).Selected = True
                               oManager.btnDelete.PerformClick()
                           End Sub)
            ProgramHost.WaitAnswered()
            ' Back to the three first-start rules, so the edited rule is gone.
            Assert.Equal(3, Rows(oManager).Length)

            ' An edit that is not saved (the rules file changed on disk meanwhile, a line more than
            ' its count) keeps the dialog open.
            Dim eResult As DialogResult = DialogResult.Abort
            ProgramHost.WhenShown(Of frmFileAssoc)(Sub(f)
                                                       ' Appends a copy of the file's last line, so the
                                                       ' file holds one line more than its count before OK
                                                       ' is pressed.
                                                       IO.File.AppendAllLines(modFileAssoc.g_sFileAssocFileName, {IO.File.ReadAllLines(modFileAssoc.g_sFileAssocFileName).Last()})
                                                       f.cmdOk.PerformClick()
                                                       ' Read right after OK: DialogResult.None means OK
                                                       ' left the dialog open; Cancel then closes it so the
                                                       ' wait can end.
                                                       eResult = f.DialogResult
                                                       f.cmdCancel.PerformClick()
                                                   End Sub)
            ProgramHost.UI(Sub()
                               oManager.lstAssociation.Items(0).Selected = True
                               oManager.btnEdit.PerformClick()
                           End Sub)
            ProgramHost.WaitAnswered()
            Assert.Equal(DialogResult.None, eResult)
        Finally
            ' Closing the manager in Finally means a failed assert does not leave its dialog open
            ' for later tests.
            ProgramHost.UI(Sub() oManager.btnClose.PerformClick())
        End Try
        ' An empty string means the program reported no error during the test.
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub

    ' In Auto mode the File Manager's uploads (cFMControls) and downloads (cDownLoader) take the
    ' type of the first rule whose pattern ends the file name, whatever its case; a name that no
    ' rule matches goes binary. The ASCII and Binary modes set the type for every file.
    <Fact>
    Public Sub AutoModeTakesTheTypeOfTheFirstRuleThatMatchesTheName()
        ProgramHost.Start()
        ' The integers that getFileTransferTypeForDirect returns for the two types in these
        ' asserts.
        Const Binary As Integer = 0, ASCII As Integer = 1
        ' Binary (TRANSFER_IMAGE) for *.aspx, which "Web documents" already makes ASCII, and for
        ' *.log, which no first-start rule covers.
        Dim oRule As New modFileAssoc.udtFileAssoc With {.m_sAssocName = "j-tools pages and logs", .m_sExtensions = "*.aspx,*.log", .m_bEnabled = True, .m_iTransferType = modFTPDecl.FTPTransferType.TRANSFER_IMAGE}
        Using oWatcher As New WindowWatcher
            Dim sProfile As String = ToolsHelpers.OpenQuickConnectFileManager()
            Try
                ProgramHost.UI(Sub() modFileAssoc.AddFileAssoc(oRule))
                ' The same checks run against the profile's File Manager and a cDownLoader built
                ' without a constructor, since the test only calls its private lookup.
                For Each oRules As Object In {ProgramHost.UI(Function() ProgramHost.CallPrivate(gfrm_main, "GetFMOfProfile", sProfile)), FormatterServices.GetUninitializedObject(GetType(cDownLoader))}
                    Dim TransferType = Function(sName As String) CInt(ProgramHost.UI(Function() ProgramHost.CallPrivate(oRules, "getFileTransferTypeForDirect", sName)))
                    ProgramHost.UI(Sub() gfrm_main.mnuToolsTransferModeAuto.PerformClick())
                    Assert.Equal(ASCII, TransferType("/site/INDEX.HTML"))
                    Assert.Equal(Binary, TransferType("/site/photo.jpeg"))
                    ' Only the new rule's *.log matches, so binary.
                    Assert.Equal(Binary, TransferType("/site/server.log"))
                    ' "Web documents" (ASCII) comes before the new rule (binary).
                    Assert.Equal(ASCII, TransferType("/site/default.aspx"))
                    ' No rule matches a name without an extension, so binary.
                    Assert.Equal(Binary, TransferType("/site/readme"))
                    ProgramHost.UI(Sub() gfrm_main.mnuToolsTransferModeASCII.PerformClick())
                    Assert.Equal(ASCII, TransferType("/site/photo.jpeg"))
                    ProgramHost.UI(Sub() gfrm_main.mnuToolsTransferModeBinary.PerformClick())
                    Assert.Equal(Binary, TransferType("/site/index.html"))
                Next
                ' An edited rule keeps its number, so the lookup right after the edit reads the rules.
                oRule.m_iTransferType = modFTPDecl.FTPTransferType.TRANSFER_ASCII
                ' Auto mode is set again before the edit, since the loop ended in Binary mode.
                ProgramHost.UI(Sub()
                                   gfrm_main.mnuToolsTransferModeAuto.PerformClick()
                                   ' The new rule was added last, so its number is the length of
                                   ' the name list.
                                   modFileAssoc.ModifyFileAssoc(modFileAssoc.GetAssociationNameList().Length, oRule)
                               End Sub)
                ' A fresh cDownLoader now gives ASCII for the log, the edited rule's type.
                Assert.Equal(ASCII, CInt(ProgramHost.UI(Function() ProgramHost.CallPrivate(FormatterServices.GetUninitializedObject(GetType(cDownLoader)), "getFileTransferTypeForDirect", "/site/server.log"))))
            Finally
                ProgramHost.UI(Sub()
                                   gfrm_main.mnuToolsTransferModeAuto.PerformClick()
                                   ' Same number as the edit: the added rule is removed and Auto
                                   ' mode restored before the File Manager closes.
                                   modFileAssoc.DeleteFileAssoc(modFileAssoc.GetAssociationNameList().Length)
                               End Sub)
                ToolsHelpers.CloseFileManager(sProfile)
            End Try
        End Using
        Assert.Equal("", ProgramHost.TakeErrors())
    End Sub
End Class
