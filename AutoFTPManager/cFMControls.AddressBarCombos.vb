' Keeps the local and remote address-bar combo boxes of the file manager in step with the folder
' being browsed, and picks a transfer mode for a file. cmbLocal holds "My Computer" at index 0,
' then drive entries whose text ends with ":" or "\", then bare folder names indented by their
' backslash count. Full paths are rebuilt by walking these entries (GetCompletePath,
' GetPathOfFolder), and deeper entries are pruned when the selection moves
' (RemoveSubFoldersFromlocalCombo, RemoveOtherItems). Pressing Enter in cmbLocal checks the typed
' path and either rebuilds the combo through SetNewFolderPath or restores the selection through
' SetBacktoOriginalFolder. The fields m_previousfolderpath, selitem and keycodecount are shared by
' these routines, and GetPathForList and SetBacktoOriginalFolder prefer the path AddToIconCombobox
' last recorded. cmbRemote entries share one folder icon and are read back by index, with -1
' standing for an empty bar.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports acclIconComboBox
Imports vbAccelerator.Components.Controls

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits Control

#Region "cmbLocal and lstFMLocal and their Relevant Routines"

    ''' <summary>
    ''' Copies m_lvRemCurrentItem into selitem, which AddToIconCombobox later reads for the new
    ''' entry's text and icon path. Whatever m_bIsStartOfFilesPrev holds, both lists end up
    ''' accepting drops, and any exception is swallowed without a dialog.
    ''' </summary>
    Private Sub lstFMRemote_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFMRemote.MouseDown
        selitem = m_lvRemCurrentItem
        Try
            If m_bIsStartOfFilesPrev = False Then
                lstFMLocal.AllowDrop = True
                lstFMRemote.AllowDrop = True
            Else
                lstFMRemote.AllowDrop = True
                lstFMLocal.AllowDrop = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub enableCreateNewFolderFromRightClick()
    End Sub
    Private Sub disableCreateNewFolderFromRightClick()
    End Sub
    ''' <summary>
    ''' Returns 1 for ASCII and 0 otherwise. In auto mode the first association whose extension
    ''' matches decides, and a missing list or no match gives 0. If none of the three menu items is
    ''' checked, no Return runs and the Integer default 0 comes back.
    ''' </summary>
    Private Function getFileTransferTypeForDirect(ByVal szFileName As String) As Integer
        If gfrm_main.mnuToolsTransferModeAuto.Checked Then
            Dim udtAssoc() As udtFileAssoc
            udtAssoc = GetAssociationList()
            If udtAssoc Is Nothing Then
                Return 0
            End If
            For iCount As Integer = 0 To udtAssoc.Length - 1
                ' The first character of m_sExtensions is dropped, and both sides are lowercased,
                ' so the match ignores case. For example, "*.TXT" becomes ".txt" and matches
                ' "readme.txt".
                If szFileName.ToLower.EndsWith(udtAssoc(iCount).m_sExtensions.Substring(1).ToLower) Then
                    Return udtAssoc(iCount).m_iTransferType
                End If
            Next
            Return 0 ' do auto
        ElseIf gfrm_main.mnuToolsTransferModeASCII.Checked Then
            Return 1 ' do ascii
        ElseIf gfrm_main.mnuToolsTransferModeBinary.Checked Then
            Return 0 ' do binary
        End If
    End Function

#End Region

#Region "Other Routines Used Apart FROM cmbLocal"
    ''' <summary>
    ''' Strips the nine characters Windows forbids in file names, so "a:b?.txt" becomes "ab.txt".
    ''' Characters are only removed, never replaced, so two different inputs can yield the same
    ''' name.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal strInput As String) As String
        strInput = strInput.Replace("\", "")
        strInput = strInput.Replace("/", "")
        strInput = strInput.Replace("*", "")
        strInput = strInput.Replace("?", "")
        strInput = strInput.Replace("<", "")
        strInput = strInput.Replace(">", "")
        strInput = strInput.Replace("""", "")
        strInput = strInput.Replace(":", "")
        strInput = strInput.Replace("|", "")
        Return strInput
    End Function

    ''' <summary>
    ''' True only when the folder text is empty or all whitespace. A Nothing argument throws,
    ''' because Trim is called on it.
    ''' </summary>
    Private Function IsRemoteFolderForQuickConnect(ByVal sRootFolder As String) As Boolean

        If (sRootFolder.Trim().Trim() = "") Then
            Return True
        Else
            Return False

        End If

    End Function
#End Region

#Region "cmbLocal and lstFMLocal and their Relevant Routines"



#End Region

#Region "Combos Routines"

    ''' <summary>
    ''' Answers whether the typed text equals an existing entry's text. The comparison is exact and
    ''' case-sensitive, and entries hold bare folder names, so "Users" can match while "C:\Users"
    ''' cannot. Drive-like text ending with ":" or ":\" is rejected before the scan. After an
    ''' exception the dialog is shown and the function returns False.
    ''' </summary>
    Private Function CheckForfolderInCombo(ByVal szfolder As String) As Boolean
        Try
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            Dim strstartName As String
            Dim i As Short
            strstartName = ""
            If (szfolder.EndsWith(":") Or szfolder.EndsWith(":\")) Then
                Return False
            End If
            For i = 0 To cmbLocal.Items.Count - 1
                itmTmp = CType(cmbLocal.Items(i), IconComboItem)
                Dim strtmp As String
                strtmp = itmTmp.Text
                If (String.Compare(szfolder, strtmp) <> 0) Then

                Else
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "CheckForfolderInCombo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Trims cmbLocal after a selection change so that only the chosen branch remains. For a drive,
    ''' GetCompletePath yields a path such as "C:" with no "\", so the condition fails and
    ''' RemoveOtherItems drops every folder entry. For a folder, the entries below it are removed
    ''' instead.
    ''' </summary>
    Private Sub RemoveSubFoldersFromlocalCombo()
        Try
            If cmbLocal.Items.Count > 0 Then
                If cmbLocal.SelectedIndex >= 0 Then
                    Dim itmtmp As New vbAccelerator.Components.Controls.IconComboItem
                    itmtmp = CType(cmbLocal.Items(cmbLocal.SelectedIndex), IconComboItem)
                    Dim strTemp As String
                    strTemp = itmtmp.Text
                    strTemp = GetCompletePath(cmbLocal.SelectedIndex)
                    ' True for any folder path, for example "C:\Users" (one "\" not at the end) or
                    ' "C:\Users\docs" (two). A drive gives "C:" and takes the Else branch.
                    If (strTemp.IndexOf("\") <> strTemp.LastIndexOf("\")) Or ((strTemp.EndsWith("\") = False) And (strTemp.IndexOf("\") >= 0)) Then
                        If cmbLocal.SelectedIndex < cmbLocal.Items.Count - 1 Then
                            Dim icindex As Integer = cmbLocal.SelectedIndex + 1
                            itmtmp = CType(cmbLocal.Items(cmbLocal.SelectedIndex + 1), IconComboItem)
                            strTemp = itmtmp.Text
                            strTemp = GetCompletePath(cmbLocal.SelectedIndex + 1)
                            ' A next entry whose full path ends with "\" or has no "\" is a
                            ' following drive and is kept. Otherwise it is a child of the
                            ' selection and is removed.
                            If (strTemp.EndsWith("\") Or (strTemp.IndexOf("\") < 0)) Then
                            Else
                                cmbLocal.Items.RemoveAt(cmbLocal.SelectedIndex + 1)
                            End If
                            Dim blnendofcombo As Boolean = False
                            If icindex < cmbLocal.Items.Count Then
                                ' Removes, at the same index, every following entry whose rebuilt
                                ' path has two or more "\". With "C:\", "Users", "docs", "x" and
                                ' "Users" selected, "docs" goes in the check above, then "x" (path
                                ' "C:\Users\x") goes here. A drive such as "D:\" rebuilds to "D:"
                                ' and ends the loop.
                                Do While (blnendofcombo = False)
                                    itmtmp = CType(cmbLocal.Items(icindex), IconComboItem)
                                    strTemp = itmtmp.Text
                                    strTemp = GetCompletePath(icindex)
                                    If (strTemp.IndexOf("\") <> strTemp.LastIndexOf("\")) Then
                                        cmbLocal.Items.RemoveAt(icindex)
                                    Else
                                        Exit Do
                                    End If
                                    If icindex = cmbLocal.Items.Count Then
                                        blnendofcombo = True
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End If
                    Else
                        RemoveOtherItems()
                    End If
                End If
            End If
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoveSubFoldersFromlocalCombo"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Keeps index 0 and entries like "C:\" that hold exactly one "\" at the end. Folder names,
    ''' bare "C:" texts and deeper paths are removed. Each removal steps i back so the shifted entry
    ''' is examined next.
    ''' </summary>
    Private Function RemoveOtherItems()
        Try
            Dim i As Int16

            For i = 1 To cmbLocal.Items.Count - 1
                Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
                ' A For loop fixes its upper bound when it starts, so this guard is what stops the
                ' loop once removals have shortened the list.
                If i > cmbLocal.Items.Count - 1 Then
                    Exit For
                End If
                itmTmp = CType(cmbLocal.Items(i), IconComboItem)
                Dim strTemp As String
                strTemp = itmTmp.Text
                If (strTemp.IndexOf("\") <> strTemp.LastIndexOf("\")) Or strTemp.IndexOf("\") < 0 Or (strTemp.EndsWith("\") = False) Then
                    cmbLocal.Items.RemoveAt(i)
                    i = i - 1
                End If

            Next

        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "RemoveOtherItems"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Index 0 returns "My Computer" without walking the entries. If no drive or "/" entry lies
    ''' above the index, the walk reaches "My Computer" itself and prefixes it as "\My Computer".
    ''' After an exception the dialog is shown and the result is Nothing.
    ''' </summary>
    Private Function GetCompletePath(ByVal iComboindex As Integer) As String
        Try
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            Dim i As Short
            Dim strPath As String = ""

            If iComboindex = 0 Then
                GetCompletePath = "My Computer"
                Exit Function
            End If
            ' Walks upward from the entry to the nearest one holding ":" or "\", the drive, or
            ' starting with "/", a path from this machine's root "/", and prefixes each folder
            ' with "\". Example: entries "C:\", "Users", "docs" at indexes 1 to 3 give
            ' "C:\Users\docs" for index 3, and "/", "/tmp", "docs" give "/tmp\docs". The drive's
            ' trailing "\" is cut so the join has a single separator, and index 1 alone yields "C:".
            For i = iComboindex To 0 Step -1
                itmTmp = CType(cmbLocal.Items(i), IconComboItem)
                Dim strTemp As String
                strTemp = itmTmp.Text
                If (strTemp.IndexOf(":") >= 0 Or strTemp.IndexOf("\") >= 0 Or strTemp.StartsWith("/")) Then
                    If strTemp.EndsWith("\") Then
                        strTemp = strTemp.Substring(0, strTemp.LastIndexOf("\"))
                    End If
                    strPath = strTemp & strPath
                    Exit For
                Else
                    strPath = "\" & strTemp & strPath
                End If
            Next
            GetCompletePath = strPath
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetCompletePath"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Resolves the index to select for the current path. It uses GetPathForList, then has
    ''' fillLocalComboInitially fill arLstDirs for that path, and matches the last collected element
    ''' against the entries. An empty arLstDirs makes arLstDirs(Count - 1) throw, and that error
    ''' goes to the dialog.
    ''' </summary>
    Private Function SetSelectedIndex() As Integer
        Try
            Dim arLstDirs As ArrayList
            Dim strpath As String
            Dim blnexit As Boolean
            strpath = GetPathForList()
            arLstDirs = New ArrayList
            If String.Compare(strpath, "My Computer") = 0 Then
                SetSelectedIndex = 0
                Exit Function
            End If
            fillLocalComboInitially(strpath, arLstDirs)
            For iCount As Integer = 0 To cmbLocal.Items.Count - 1
                Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
                itmTmp = CType(cmbLocal.Items(iCount), IconComboItem)
                ' Looks for the entry equal to the last element collected in arLstDirs and offsets by
                ' arLstDirs.Count - 1. If nothing matches, the function returns 0, which is the "My
                ' Computer" entry.
                If (String.Compare(itmTmp.Text, CType(arLstDirs(arLstDirs.Count - 1), String)) = 0) Then
                    Return iCount + arLstDirs.Count - 1
                End If
            Next
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetSelectedIndex"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Restores the cmbLocal selection after a typed path was rejected. The return value is never
    ''' set, so callers get Nothing.
    ''' </summary>
    Private Function SetBacktoOriginalFolder() As String
        Try
            Dim j As Integer
            Dim blndrivedata As Boolean
            Dim strstartName As String
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            Dim iLastEntry As Integer
            Dim strTmp As String
            iLastEntry = -1
            blndrivedata = False
            ' When AddToIconCombobox has recorded a path, SetSelectedIndex finds its entry, and
            ' the scan below is skipped.
            If m_previousfolderpath.Trim <> "" Then
                cmbLocal.SelectedIndex = SetSelectedIndex()
                Exit Function
            End If

            ' Same scan as GetPathOfFolder. iLastEntry ends on the last folder entry, or on the last drive
            ' if no folder follows. It stays -1, clearing the selection, when only index 0 exists.
            For j = 1 To cmbLocal.Items.Count - 1
                itmTmp = CType(cmbLocal.Items(j), IconComboItem)
                strTmp = itmTmp.Text
                If (strTmp.EndsWith(":") Or strTmp.EndsWith("\")) And blndrivedata = False Then
                    strstartName = strTmp.Substring(0, strTmp.IndexOf(":") + 1)
                    iLastEntry = j
                ElseIf (strTmp.EndsWith(":") = False And strTmp.EndsWith("\") = False) Then
                    blndrivedata = True
                    strstartName = strstartName & "\" & strTmp
                    iLastEntry = j
                End If
            Next
            cmbLocal.SelectedIndex = iLastEntry
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetBacktoOriginalFolder"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds cmbLocal from the typed text. A trailing "\" is cut unless the text is a drive
    ''' root, so "C:\Users\" becomes "C:\Users" and "C:\" stays as it is. A bare "C:" is given its
    ''' "\" before initializeLocalCombo runs.
    ''' </summary>
    Private Function SetNewFolderPath()
        Try
            Dim strFolderPath As String
            strFolderPath = cmbLocal.Text.Trim


            If (strFolderPath.EndsWith(":\") = False And strFolderPath.EndsWith(":") = False And strFolderPath.EndsWith("\")) Then
                strFolderPath = strFolderPath.Substring(0, strFolderPath.Length - 1)
            End If
            RemoveOtherItems()
            cmbLocal.Items.Clear()
            If strFolderPath.EndsWith(":") Then
                strFolderPath = strFolderPath & "\"
            End If

            initializeLocalCombo(strFolderPath)
            ' Flips keycodecount between 0 and 1. Coming from cmbLocal_KeyDown, which has just set
            ' it to 0, it ends at 1.
            If keycodecount = 0 Then
                keycodecount = 1
            Else
                keycodecount = 0
            End If

        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetNewFolderPath"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the deepest path from the entries. Drive entries seen before any folder replace the
    ''' root with the text up to ":", so "C:\" gives "C:". Folders then append "\name", and later
    ''' drives are ignored. For example, "C:\", "D:\", "Users", "docs" gives "D:\Users\docs". With
    ''' no folder entries the result is "".
    ''' </summary>
    Private Function GetPathOfFolder() As String
        Try
            Dim blndrivedata As Boolean
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            Dim iEntry As Integer
            Dim strTmp As String
            Dim rootstr As String

            blndrivedata = False

            For iEntry = 1 To cmbLocal.Items.Count - 1
                itmTmp = CType(cmbLocal.Items(iEntry), IconComboItem)
                strTmp = itmTmp.Text

                If (strTmp.EndsWith(":") Or strTmp.EndsWith("\")) And blndrivedata = False Then
                    rootstr = strTmp.Substring(0, strTmp.IndexOf(":") + 1)
                ElseIf (strTmp.EndsWith(":") = False And strTmp.EndsWith("\") = False) Then
                    blndrivedata = True
                    ' A folder seen before any drive starts from a Nothing root, which
                    ' concatenates as empty and gives "\name".
                    rootstr = rootstr & "\" & strTmp
                End If

            Next

            If blndrivedata = False Then
                rootstr = ""
                GetPathOfFolder = rootstr
                Exit Function
            End If
            GetPathOfFolder = rootstr
            Exit Function

        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetPathOfFolder"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Inserts selitem's text as a new entry just after index. A "\" is added to szpath when bslash
    ''' is False, so "C:\Users" plus "docs" forms "C:\Users\docs" and gets indentation 2. Each call
    ''' appends one more image to imgIconCombolist. The full path is stored in m_previousfolderpath,
    ''' which later path lookups prefer over scanning the combo.
    ''' </summary>
    Private Function AddToIconCombobox(ByVal szpath As String, ByVal index As Integer, ByVal bslash As Boolean)
        Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
        itmTmp.Text = selitem.Text
        If bslash = False Then
            szpath = szpath + "\"
        End If
        imgIconCombolist.Images.Add(modGetLocalIcon.getIcon((szpath & selitem.Text)))
        itmTmp.Icon = imgIconCombolist.Images.Count - 1
        itmTmp.Indentation = GetMargin(szpath + selitem.Text)
        cmbLocal.Items.Insert(index + 1, itmTmp)
        m_previousfolderpath = szpath + selitem.Text

    End Function
    ''' <summary>
    ''' Counts the "\" characters, so "C:\a\b" gives 2. This count is the indentation depth of a
    ''' cmbLocal entry.
    ''' </summary>
    Private Function GetMargin(ByVal filepath As String) As Integer

        Try
            Dim i As Int16
            Dim indicator As Int16
            indicator = 0
            For i = 0 To filepath.Length - 1
                If String.Compare(filepath.Substring(i, 1), "\") = 0 Then
                    indicator = indicator + 1
                End If
            Next
            GetMargin = indicator
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetMargin"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Picks the current local path in priority order: the recorded m_previousfolderpath, then "My
    ''' Computer" when index 0 is selected, then GetPathOfFolder, and finally the raw combo text
    ''' when no folder entries exist.
    ''' </summary>
    Private Function GetPathForList() As String
        If m_previousfolderpath.Trim <> "" Then
            Return m_previousfolderpath
        Else
            If cmbLocal.SelectedIndex >= 0 Then
                If cmbLocal.SelectedItem.Text = "My Computer" Then
                    Return cmbLocal.SelectedItem.Text
                End If
            End If

            Dim strpath As String
            strpath = GetPathOfFolder()

            If strpath.Trim = "" Then
                strpath = cmbLocal.Text
            End If

            Return strpath
        End If
    End Function
    ''' <summary>
    ''' Selects the cmbLocal entry matching the first selected item in lstFMLocal. Both sides are
    ''' normalised to end with "\", so entry "C:" matches list item "C:\". A folder entry such as
    ''' "Users" never gains the "\" and so cannot match "Users\". With nothing selected,
    ''' SelectedItems(0) throws and the error goes to the dialog.
    ''' </summary>
    Private Sub SetActiveIndexForDrive()
        Try
            Dim itmtmp As New vbAccelerator.Components.Controls.IconComboItem
            Dim strPath As String
            Dim i As Integer
            strPath = lstFMLocal.SelectedItems(0).Text
            If strPath.EndsWith("\") = False Then
                strPath = strPath & "\"
            End If
            For i = 0 To cmbLocal.Items.Count - 1
                itmtmp = CType(cmbLocal.Items(i), IconComboItem)
                Dim strTemp As String
                strTemp = itmtmp.Text
                If strTemp.EndsWith(":") Then
                    strTemp = strTemp & "\"
                End If
                If (String.Compare(strTemp, strPath) = 0) Then
                    cmbLocal.SelectedIndex = i
                    Exit Sub
                End If

            Next

        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "SetActiveIndexForDrive"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Holds 0 or 1, starts at 0, and is read and written only by cmbLocal_KeyDown.
    ''' </summary>
    Dim m_iEnterKeyToggle As Integer
    ''' <summary>
    ''' Any key first marks keycodecount as 1, and Back, Delete or Space reset it to 0 at the end.
    ''' Because CheckForfolderInCombo runs first, text equal to any existing entry, including "My
    ''' Computer" at index 0, leaves without navigating.
    ''' </summary>
    Private Sub cmbLocal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbLocal.KeyDown
        Try

            keycodecount = 1
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' m_iEnterKeyToggle flips on every Enter, so only every other Enter KeyDown is processed. The
                ' first is handled (m_iEnterKeyToggle 0 to 1) and the next only resets m_iEnterKeyToggle to 0.
                If (m_iEnterKeyToggle = 1) Then
                    m_iEnterKeyToggle = 0
                Else
                    m_iEnterKeyToggle = m_iEnterKeyToggle + 1
                    keycodecount = 0
                    If CheckForfolderInCombo(cmbLocal.Text.Trim) Then
                        keycodecount = 0
                        Exit Sub
                    End If
                    ' Directory.Exists is also False for malformed paths and folders the process
                    ' cannot read. A relative text is resolved against the process's current
                    ' directory.
                    If (System.IO.Directory.Exists(cmbLocal.Text.Trim) = False) Then
                        MsgBox("Can't find folder""" + cmbLocal.Text + """")
                        SetBacktoOriginalFolder()

                        If keycodecount = 0 Then
                            keycodecount = 1
                        Else
                            keycodecount = 0
                        End If

                        Exit Sub
                    End If
                    If String.Compare(cmbLocal.Text.Trim, "My Computer") = 0 Then
                        cmbLocal.SelectedIndex = 0
                        Exit Sub
                    End If

                    ' Reached only for an existing directory not already listed, and the combo is
                    ' rebuilt around it.
                    SetNewFolderPath()

                End If

            End If

            If e.KeyCode = System.Windows.Forms.Keys.Back Or e.KeyCode = System.Windows.Forms.Keys.Delete Or e.KeyCode = System.Windows.Forms.Keys.Space Then
                keycodecount = 0
            End If
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "cmbLocal_KeyDown"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' While the combo has focus, the File Delete menu loses its Del shortcut so the Delete key
    ''' edits the typed text. LostFocus gives the shortcut back.
    ''' </summary>
    Private Sub cmbLocal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocal.GotFocus
        ModuleMain.gfrm_main.mnuFileDelete.Shortcut = Shortcut.None
        keycodecount = 0
    End Sub

    Private Sub cmbLocal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocal.LostFocus
        ModuleMain.gfrm_main.mnuFileDelete.Shortcut = Shortcut.Del
    End Sub

#End Region

#Region "cmbRemote And lstFMRemote"
    ''' <summary>
    ''' Returns the selected entry's trimmed text, or the last entry's when nothing is selected.
    ''' With an empty bar it returns the combo's raw text untrimmed.
    ''' </summary>
    Private Function GetLastItemFromRemoteAddressbar() As String
        Try
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            If Me.cmbRemote.SelectedIndex >= 0 Then
                itmTmp = cmbRemote.SelectedItem
                GetLastItemFromRemoteAddressbar = itmTmp.Text.Trim
                Exit Function
            ElseIf (cmbRemote.Items.Count - 1 >= 0) Then
                itmTmp = CType(cmbRemote.Items(Me.cmbRemote.Items.Count - 1), IconComboItem)
                GetLastItemFromRemoteAddressbar = itmTmp.Text.Trim
                Exit Function
            Else
                Return cmbRemote.Text
            End If
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetLastItemFromRemoteAddressbar"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' Adds a folder entry and returns its position. A negative index appends, and any other index
    ''' inserts there. The folder icon of the application's startup directory is loaded once, when
    ''' the image list is empty, and each item takes the last image index. An index past the end
    ''' throws, and after the dialog the function returns 0.
    ''' </summary>
    Private Function AddToRemoteAddressBar(ByVal index As Integer, ByVal szfoldername As String) As Integer
        Try

            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            If Me.imgRemoteIconcombolist.Images.Count < 1 Then
                Dim ic As Icon
                ic = modGetLocalIcon.getDirIcon(Application.StartupPath, False)
                Me.imgRemoteIconcombolist.Images.Add(ic)
                ic.Dispose()
            End If
            itmTmp.Text = szfoldername
            itmTmp.Icon = imgRemoteIconcombolist.Images.Count - 1
            If index < 0 Then
                cmbRemote.Items.Add(itmTmp)
                Return cmbRemote.Items.Count - 1
            Else
                cmbRemote.Items.Insert(index, itmTmp)
                Return index
            End If
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "AddToRemoteAddressBar"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try

    End Function
    ''' <summary>
    ''' Returns the selected index, or else the last index. An empty bar gives -1, which
    ''' GetFolderNameFromIndex turns into "".
    ''' </summary>
    Private Function GetIndexOfCurrentRemoteFolder() As Integer
        Try

            If cmbRemote.SelectedIndex > -1 Then
                Return cmbRemote.SelectedIndex
            Else
                Return cmbRemote.Items.Count - 1
            End If
        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetIndexOfCurrentRemoteFolder"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function
    ''' <summary>
    ''' A negative index returns "". An index past the end throws, and after the dialog the result
    ''' is Nothing.
    ''' </summary>
    Private Function GetFolderNameFromIndex(ByVal index As Integer) As String
        Try
            Dim itmTmp As New vbAccelerator.Components.Controls.IconComboItem
            If index > -1 Then
                itmTmp = CType(cmbRemote.Items(index), IconComboItem)
                GetFolderNameFromIndex = itmTmp.Text
            Else
                Return ""
            End If

        Catch ex As Exception
            Dim frmobj As New frmSendError
            With frmobj
                .FormNameForBug = "cFMControls"
                .SubroutineNameForBug = "GetFolderNameFromIndex"
                .ErrDescriptionForBug = ex.Message
                .Errn = -1
                .ErrStacktrace = ex.StackTrace
                .Errp = ex.Source
            End With
            frmobj.ShowDialog()
        End Try
    End Function

#End Region

End Class

End Namespace
