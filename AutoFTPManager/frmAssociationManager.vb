' Shows the saved file transfer types in a list view and lets the user add, edit or delete them
' from buttons, a context menu, a double-click or the Enter and Delete keys. FillAssociationList
' rebuilds the list and its icon image list from modFileAssoc.g_sFileAssocFileName, and every add,
' edit or delete ends by calling it again so the view matches the file. Rows and file records are
' linked by position: a record number is always the row index plus one. Each method catches its
' own exceptions and reports them through frmSendError instead of letting them reach the caller.
Option Strict Off
Option Explicit On
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMMessages
Imports AutoFTPManager.Licensing.CBLicensing
Namespace AutoFTPManager
Public Class frmAssociationManager

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds the row under the pointer at the last mouse-down, or Nothing when the press landed on
    ''' empty space, since GetItemAt returns Nothing there.
    ''' </summary>
    Private oClickedFileAssocItem As New System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' The mouse-down arguments captured alongside oClickedFileAssocItem.
    ''' </summary>
    Private AssocMouseArgs As System.Windows.Forms.MouseEventArgs
    ''' <summary>
    ''' Rebuilds the list from the file: the first line gives the record count, and each following
    ''' line is one record whose fields are separated by "?". Every line is passed through
    ''' CryptString with False before it is parsed.
    ''' </summary>
    Private Sub FillAssociationList()
        Dim oFileAssocListItem As New System.Windows.Forms.ListViewItem
        Dim oFile As New cAsyncFile
        Dim hToIcon As IntPtr
        Dim i As Integer
        Dim oIcon As System.Drawing.Icon
        Dim sExt As String
        Dim FileContents As String
        Dim FileLine() As String
        Dim sNumber As String
        Dim iFileNum As Integer
        Dim sSplit() As String
        Try
            ' Called before the file is opened, so the read below sees the file as it stands after
            ' this check.
            modFileAssoc.CheckAssociationFileForChange()

            ' Remove the file associations which are not relevant
            Dim iRemovedItems As Integer
            ' Keeps the first two images and drops the rest. Because each removal shifts later
            ' images down, i - iRemovedItems is always 2. With five images, the loop runs for i =
            ' 2, 3, 4 and removes index 2 three times, leaving two.
            For i = 2 To imlAssoc.Images.Count - 1
                imlAssoc.Images.RemoveAt(i - iRemovedItems)
                iRemovedItems = iRemovedItems + 1
            Next i

            lstAssociation.Items.Clear()
            iFileNum = FreeFile()
            oFile.Open(modFileAssoc.g_sFileAssocFileName, IO.FileMode.Open)
            FileContents = CryptString(oFile.ReadLine, False)
            sNumber = Trim(FileContents)
            ' Val returns 0 for a blank or non-numeric count, so the loop then adds no rows.
            Dim dwLines As Double = Val(sNumber)
            For i = 1 To dwLines
                FileContents = CryptString(oFile.ReadLine, False)
                sSplit = Split(FileContents, "?")
                ' Field 2 is a comma-separated list. Only its first entry is used for the icon,
                ' minus its first character; for example "*.txt,*.log" gives ".txt".
                FileLine = Split(sSplit(2), ",")
                sExt = Mid(FileLine(0), 2)
                Try
                    hToIcon = getHndToIconForAssociation(sExt, False)
                    oIcon = System.Drawing.Icon.FromHandle((hToIcon))
                Catch
                    oIcon = getDefaultIcon(False)
                End Try
                imlAssoc.Images.Add(oIcon)

                ' Record i uses image i + 1: the two kept images occupy 0 and 1, so record 1's
                ' icon, added just above, sits at index 2.
                oFileAssocListItem = lstAssociation.Items.Add(sSplit(1), i + 1)
                oFileAssocListItem.SubItems.Add(sSplit(2))
                ' Any field-4 value that Val reads as 0, including non-numeric text, is shown as
                ' BINARY; every other value is shown as ASCII.
                If Val(sSplit(4)) = 0 Then ' Binary
                    oFileAssocListItem.SubItems.Add("BINARY")
                Else
                    oFileAssocListItem.SubItems.Add("ASCII")
                End If
                Dim dPriority As Double = Val(sSplit(5))
                ' Only priorities 0, 1 and 2 add a column. Any other value leaves that row without
                ' a priority cell.
                Select Case dPriority
                    Case 0
                        oFileAssocListItem.SubItems.Add("Low")
                    Case 1
                        oFileAssocListItem.SubItems.Add("Normal")
                    Case 2
                        oFileAssocListItem.SubItems.Add("High")
                End Select
            Next i
            oFile.Close()
        Catch exAssoc As System.Exception
            oFile.Close()
            ' Every catch block in this form follows this pattern: it records the form, method,
            ' message, stack trace and source, with -1 as the number, and shows the report
            ' modally.
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "FillAssociationList"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sets which context-menu items are enabled and, when bShow is true, opens the menu. Edit and
    ''' Delete are disabled when nothing is selected; with a selection, the menu opens at the
    ''' selected row's height.
    ''' </summary>
    Private Sub DisplayAssocCM(Optional ByVal bShow As Boolean = True)
        Try
            EnableAllCMAssoc()
            If lstAssociation.SelectedItems.Count < 1 Then
                cmnCMFileAssocDel.Enabled = False
                cmnCMFileAssocMod.Enabled = False
                If bShow Then
                    ' With no selection, the menu opens 10 pixels in from the list's left and top.
                    cmnCMFileAssoc.Show(lstAssociation, New System.Drawing.Point(lstAssociation.Left + 10, lstAssociation.Top + 10))
                End If
            Else
                If bShow Then
                    ' The vertical offset is (index + 2) rows of font height. For example, row 0
                    ' with a 13-pixel font gives Top + 26.
                    cmnCMFileAssoc.Show(lstAssociation, New System.Drawing.Point(lstAssociation.Left + 10, lstAssociation.Top + ((lstAssociation.SelectedItems(0).Index + 2) * lstAssociation.Items(0).Font.Height)))
                End If
            End If
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "DisplayAssocCM"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Turns every context-menu item back on, so the disabling in DisplayAssocCM starts from a
    ''' known state each time.
    ''' </summary>
    Private Sub EnableAllCMAssoc()
        Dim i As Integer
        Try
            For i = 0 To cmnCMFileAssoc.MenuItems.Count - 1
                cmnCMFileAssoc.MenuItems(i).Enabled = True
            Next i
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "EnableAllCMAssoc"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub AddAssoc()
        Try
            Dim fFileAssoc As New frmFileAssoc
            fFileAssoc.Text = "New File Transfer Type"
            ' Cancel returns without reloading, so the list is left untouched.
            If fFileAssoc.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            System.GC.Collect()
            FillAssociationList()
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "AddAssoc"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor for the first selected row in edit mode. After the editor closes, the list
    ''' is reloaded and the same row is selected again.
    ''' </summary>
    Private Sub ModifyAssoc()
        Dim fFileAssoc As New frmFileAssoc
        Try
            If lstAssociation.SelectedItems.Count = 0 Then
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_CHOOSE_FILEASSOC, Me)
                lstAssociation.Focus()
                ' With nothing selected, the first row is selected as a hint. On an empty list,
                ' no row is selected.
                If lstAssociation.Items.Count > 0 Then lstAssociation.Items(0).Selected = True
                Exit Sub
            End If

            ' The 1-based record number is handed to the editor. It is also read back after the
            ' reload to find the row to reselect.
            fFileAssoc.m_iFileAssocRecNumber = lstAssociation.SelectedItems(0).Index + 1
            fFileAssoc.m_bModify = True
            fFileAssoc.Text = "Edit File Transfer Type"
            If fFileAssoc.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            System.GC.Collect()
            FillAssociationList()
            lstAssociation.Items(fFileAssoc.m_iFileAssocRecNumber - 1).Selected = True
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "ModifyAssoc"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub DeleteAssoc()
        Try
            ' Only the first selected row is deleted. It is identified by the same index + 1
            ' record number that ModifyAssoc uses.
            If lstAssociation.SelectedItems.Count > 0 Then
                If ShowMsgBox(AFM_Message.AFM_Messages.MSG_CONFIRM_DEL_FILE, Me) = MsgBoxResult.Yes Then
                    DeleteFileAssoc(lstAssociation.SelectedItems(0).Index + 1)
                    FillAssociationList()
                Else
                    ' If the user declines the confirmation, the list is left unchanged and is not
                    ' reloaded.
                    Exit Sub
                End If
            Else
                ShowMsgBox(AFM_Message.AFM_Messages.MSG_CHOOSE_FILEASSOC_DEL, Me)
                lstAssociation.Focus()
                ' The same hint applies here.
                If lstAssociation.Items.Count > 0 Then lstAssociation.Items(0).Selected = True
            End If
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "DeleteAssoc"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub
    Private Sub lstAssociation_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAssociation.DoubleClick
        Try
            ModifyAssoc()
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "lstAssociation_DoubleClick"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub
    Private Sub lstAssociation_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAssociation.MouseDown
        Try
            ' Only captures state here. The context menu itself is opened by the control and
            ' refreshed in cmnCMFileAssoc_Popup.
            oClickedFileAssocItem = lstAssociation.GetItemAt(e.X, e.Y)
            AssocMouseArgs = e
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "lstAssociation_MouseDown"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMFileAssoc_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnCMFileAssoc.Popup
        Try
            ' Passing False only refreshes which items are enabled. The menu is already being
            ' shown, so it is not opened a second time.
            DisplayAssocCM(False)
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "cmnCMFileAssoc_Popup"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMFileAssocDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnCMFileAssocDel.Click
        Try
            DeleteAssoc()
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "cmnCMFileAssocDel_Click"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMFileAssocMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnCMFileAssocMod.Click
        Try
            ModifyAssoc()
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "cmnCMFileAssocMod_Click"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    Private Sub cmnCMFileAssocNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnCMFileAssocNew.Click
        Try
            AddAssoc()
        Catch exAssoc As System.Exception
            Dim bug As New frmSendError
            With bug
                .FormNameForBug = "frmAssociationManager"
                .SubroutineNameForBug = "cmnCMFileAssocNew_Click"
                .ErrDescriptionForBug = exAssoc.Message
                .Errn = -1
                .ErrStacktrace = exAssoc.StackTrace
                .Errp = exAssoc.Source
            End With
            bug.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the help topic before the first fill, so help is available as soon as the list appears.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        AutoFTPManager.AFMProfileFunctions.modProfile.SetHelpString(Me, "OpeningFileAssociations.htm")
        FillAssociationList()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button handlers call straight through, relying on each method's own error handling.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddAssoc()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ModifyAssoc()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteAssoc()
    End Sub

    Private Sub lstAssociation_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAssociation.Resize
        Dim colHeader As System.Windows.Forms.ColumnHeader
        If lstAssociation.Columns.Count > 0 Then
            For Each colHeader In lstAssociation.Columns
                ' Splits the width evenly and subtracts 10 per column. For example, a width of 400
                ' with 4 columns gives 90 each. The Double result is narrowed to Integer under
                ' Option Strict Off.
                colHeader.Width = ((lstAssociation.Width / lstAssociation.Columns.Count) - 10)
            Next
        End If
    End Sub

    Private Sub lstAssociation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAssociation.KeyDown
        Dim iKey As Integer = e.KeyValue
        ' Enter edits the selected row and Delete removes it; all other keys are ignored.
        Select Case iKey
            Case Keys.Enter
                ModifyAssoc()
            Case Keys.Delete
                DeleteAssoc()
        End Select
    End Sub
End Class
End Namespace
