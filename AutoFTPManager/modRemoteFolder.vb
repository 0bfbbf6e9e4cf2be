' Fills a remote-file ListView either from a parsed FTP directory listing (showRemoteFolder) or
' from the children of a remote tree node (newShowRemoteFolder). Both clear the list, the image
' list and the caller's icon cache, then add folders in one pass and files in a second, so folders
' come before files. The hashtable caches image-list positions: the key "*" holds the folder icon
' and each dotted extension holds a file icon. associateIcon loads each new file icon and sets it
' on the given row. The stored indices are positions in the ImageList passed alongside the
' hashtable.
Namespace AutoFTPManager
Public Module modRemoteFolder

	''' <summary>
	''' Sets the icon size to 32x32 when blarge is True and to 16x16 otherwise, and uses the one
	''' ImageList as both the small and the large list. If objDir is Nothing, the list is left
	''' cleared. Entries are read with indices 1 to Count.
	''' </summary>
	Public Function showRemoteFolder(ByRef objDir As cFTPDirList, ByVal szRemoteFolder As String, ByRef lstRemote As ListView, ByRef imgLstIcons As ImageList, ByRef m_hashTblImg As Hashtable, Optional ByVal blarge As Boolean = False)
		Dim i, c As Integer
        Dim lstItem As System.Windows.Forms.ListViewItem
		Dim szExt, szFullFileName As String
        Dim lICon As System.Drawing.Icon
		Dim j, l, k As Integer
		Dim imgSize As New Size
		lstRemote.SmallImageList = imgLstIcons
		lstRemote.LargeImageList = imgLstIcons
		lstRemote.Items.Clear()
		m_hashTblImg.Clear()
		If blarge = True Then
			imgSize.Height = 32
			imgSize.Width = 32
			imgLstIcons.ImageSize = imgSize
		Else
			imgSize.Height = 16
			imgSize.Width = 16
			imgLstIcons.ImageSize = imgSize
		End If
		imgLstIcons.Images.Clear()
		' c is the index of the next row; it matches Items because the list was just cleared and
		' every Add is followed by c + 1.
		c = 0
		If objDir Is Nothing Then Exit Function

        For i = 1 To objDir.Count() 'Add Folders
            ' Links are listed with folders and get the folder icon and the text "File Folder".
            ' Only directories reported with size 0 show a blank size, while links show their
            ' size. Each folder row carries the remote path in its Tag.
            If objDir.Item(i).m_sFileName <> "." And objDir.Item(i).m_sFileName <> ".." Then
                If objDir.Item(i).m_bDirectory = True Or objDir.Item(i).m_bIsLink Then
                    lstRemote.Items.Add(objDir.Item(i).m_sFileName)
                    lstRemote.Items.Item(c).Tag = szRemoteFolder
                    If objDir.Item(i).m_bDirectory = True And objDir.Item(i).m_lSize = 0 Then
                        lstRemote.Items.Item(c).SubItems.Add("")
                    Else
                        lstRemote.Items.Item(c).SubItems.Add(CStr(objDir.Item(i).m_lSize))
                    End If
                    lstRemote.Items.Item(c).SubItems.Add("File Folder")
                    lstRemote.Items.Item(c).SubItems.Add(objDir.Item(i).m_sDate + " " + objDir.Item(i).m_sTime)
                    lstRemote.Items.Item(c).SubItems.Add(objDir.Item(i).m_sAttrib)
                    ' The folder icon is loaded once; later folders reuse the index stored under
                    ' "*".
                    If m_hashTblImg.Contains("*") = False Then
                        If blarge Then
                            lICon = getDirIcon(System.Windows.Forms.Application.UserAppDataPath, True)
                        Else
                            lICon = getDirIcon(System.Windows.Forms.Application.UserAppDataPath, False)
                        End If
                        imgLstIcons.Images.Add(lICon)
                        lstRemote.Items(c).ImageIndex = imgLstIcons.Images.Count - 1
                        m_hashTblImg.Add("*", imgLstIcons.Images.Count - 1)
                    Else
                        lstRemote.Items.Item(c).ImageIndex = CType(m_hashTblImg("*"), Integer)
                    End If
                    c = c + 1
                End If
            End If
        Next


        For i = 1 To objDir.Count()
            If objDir.Item(i).m_sFileName <> "." And objDir.Item(i).m_sFileName <> ".." Then
                If objDir.Item(i).m_bDirectory = False And objDir.Item(i).m_bIsLink = False Then
                    lstRemote.Items.Add(objDir.Item(i).m_sFileName)
                    lstRemote.Items.Item(c).SubItems.Add(CStr(objDir.Item(i).m_lSize))
                    lstRemote.Items.Item(c).SubItems.Add(GetExtDescFromFileName(objDir.Item(i).m_sFileName))
                    lstRemote.Items.Item(c).SubItems.Add(objDir.Item(i).m_sDate + " " + objDir.Item(i).m_sTime)
                    lstRemote.Items.Item(c).SubItems.Add(objDir.Item(i).m_sAttrib)
                    szFullFileName = objDir.Item(i).m_sFileName
                    ' Searching the reversed name finds the last dot, and the extension keeps the
                    ' dot. Example: "a.tar.gz" reverses to "zg.rat.a", the dot is at position 3,
                    ' so Substring(8 - 3) gives ".gz". Hashtable keys compare case-sensitively, so
                    ' ".GZ" and ".gz" get separate images.
                    j = InStr(1, StrReverse(szFullFileName), ".")
                    'Icon 
                    If j <> 0 Then
                        szExt = szFullFileName.Substring(Len(szFullFileName) - j)
                        If m_hashTblImg.Contains(szExt) = False Then
                            If blarge Then
                                associateIcon(szExt, lstRemote, imgLstIcons, m_hashTblImg, c, True)
                            Else
                                associateIcon(szExt, lstRemote, imgLstIcons, m_hashTblImg, c)
                            End If
                            ' associateIcon appends one image per call, so the image just added
                            ' sits at Count - 1.
                            m_hashTblImg.Add(szExt, imgLstIcons.Images.Count - 1)
                        Else
                            lstRemote.Items.Item(c).ImageIndex = CType(m_hashTblImg(szExt), Integer)
                        End If
                    Else
                        ' Names without a dot are never cached, so each such file appends another
                        ' image.
                        associateIcon(Nothing, lstRemote, imgLstIcons, m_hashTblImg, c, blarge)
                    End If
                    c = c + 1
                End If
            End If
        Next


	End Function

	''' <summary>
	''' Asks getHndToIcon for an icon handle for the extension. A zero handle falls back to
	''' getDefaultIcon; otherwise the handle is wrapped with Icon.FromHandle and added to the list.
	''' In both cases the row at iIndex is given the index of the last image in the list.
	''' </summary>
	Public Function associateIcon(ByVal ext As String, ByRef lst As ListView, ByRef imgLstIcons As ImageList, ByRef m_hashTblImg As Hashtable, ByVal iIndex As Integer, Optional ByVal bLarge As Boolean = False)
        Dim hICon As IntPtr = New IntPtr()
        If bLarge Then
            hICon = getHndToIcon(ext, True)
        Else
            hICon = getHndToIcon(ext, False)
        End If
		If hICon.ToInt32() = 0 Then
            Dim lICon As System.Drawing.Icon
			If bLarge Then
				lICon = getDefaultIcon(True)
			Else
				lICon = getDefaultIcon(False)
			End If
			imgLstIcons.Images.Add(lICon)
			lst.Items(iIndex).ImageIndex = imgLstIcons.Images.Count - 1
		Else
            Dim objIcon As System.Drawing.Icon
            objIcon = System.Drawing.Icon.FromHandle(hICon)
            Dim frmerr As frmSendError
            Try
                imgLstIcons.Images.Add(objIcon)
            Catch objX As ObjectDisposedException
                frmerr = New frmSendError
                With frmerr
                    .FormNameForBug = "modRemoteFolder"
                    .SubroutineNameForBug = "associate icon"
                    .ErrDescriptionForBug = objX.Message
                    .Errn = -1
                    .ErrStacktrace = objX.StackTrace
                    .Errp = objX.Source
                End With
                frmerr.ShowDialog()
            End Try
			lst.Items(iIndex).ImageIndex = imgLstIcons.Images.Count - 1
		End If
	End Function

	''' <summary>
	''' Reads the node's children instead of a directory listing, and each child must cast to
	''' cRemoteTreeNode or CType throws. The ImageList is attached only as the large or small list
	''' that matches the current View, and the View also sets the large flag passed to getDirIcon
	''' and associateIcon. Unlike showRemoteFolder, folders are chosen by bDirectory alone, sizes
	''' are always shown, date and time are joined by two spaces, no Tag is set and getDirIcon gets
	''' the startup path.
	''' </summary>
	Public Function newShowRemoteFolder(ByRef trParentNode As cRemoteTreeNode, ByVal lstRemote As ListView, ByRef imgLstIcons As ImageList, ByRef m_hashTblImg As Hashtable)
		Dim i, c As Integer
		Dim lstItem As ListViewItem
		Dim szExt, szFullFileName As String
        Dim lICon As System.Drawing.Icon
		Dim j As Integer
		lstRemote.Items.Clear()
		If lstRemote.View = View.LargeIcon Then
			lstRemote.LargeImageList = imgLstIcons
		Else
			lstRemote.SmallImageList = imgLstIcons
		End If
		lstRemote.Items.Clear()
		m_hashTblImg.Clear()
		imgLstIcons.Images.Clear()
		c = 0
		' LastNode is Nothing only when the node has no children; the list then stays cleared.
		If trParentNode.LastNode Is Nothing Then Exit Function

		' LastNode.Index is the last child's index, so 0 to it covers every child.
		For i = 0 To trParentNode.LastNode.Index ''Add Folders
            If trParentNode.Nodes.Item(i).Text <> "." And trParentNode.Nodes.Item(i).Text <> ".." Then
                Dim cPNode As cRemoteTreeNode = CType(trParentNode.Nodes.Item(i), cRemoteTreeNode)
                If cPNode.bDirectory Then
                    ' Rows are addressed through the returned lstItem and its Index rather than
                    ' through a counter.
                    lstItem = lstRemote.Items.Add(trParentNode.Nodes.Item(i).Text)
                    lstItem.SubItems.Add(CStr(cPNode.lSize))
                    lstItem.SubItems.Add("File Folder")
                    lstItem.SubItems.Add(cPNode.szDate + "  " + cPNode.szTime)
                    lstItem.SubItems.Add(cPNode.szAttributes)
                    If m_hashTblImg.Contains("*") = False Then
                        If lstRemote.View = View.LargeIcon Then
                            lICon = getDirIcon(System.Windows.Forms.Application.StartupPath, True)
                        Else
                            lICon = getDirIcon(System.Windows.Forms.Application.StartupPath, False)
                        End If
                        imgLstIcons.Images.Add(lICon)
                        lstItem.ImageIndex = imgLstIcons.Images.Count - 1
                        m_hashTblImg.Add("*", imgLstIcons.Images.Count - 1)
                    Else
                        lstItem.ImageIndex = CType(m_hashTblImg("*"), Integer)
                    End If
                    c = c + 1
                End If
            End If
		Next

		For i = 0 To trParentNode.LastNode.Index
            If trParentNode.Nodes.Item(i).Text <> "." And trParentNode.Nodes.Item(i).Text <> ".." Then
                Dim cPNode As cRemoteTreeNode = CType(trParentNode.Nodes.Item(i), cRemoteTreeNode)
                If cPNode.bDirectory = False Then
                    lstItem = lstRemote.Items.Add(trParentNode.Nodes.Item(i).Text)
                    lstItem.SubItems.Add(CStr(cPNode.lSize))
                    lstItem.SubItems.Add(GetExtDescFromFileName(cPNode.Text))
                    lstItem.SubItems.Add(cPNode.szDate + "  " + cPNode.szTime)
                    lstItem.SubItems.Add(cPNode.szAttributes)
                    szFullFileName = trParentNode.Nodes.Item(i).Text

                    ' Same last-dot rule as showRemoteFolder: "x.tar.gz" gives ".gz".
                    j = InStr(1, StrReverse(szFullFileName), ".")
                    'Icon 
                    If j <> 0 Then
                        szExt = szFullFileName.Substring(Len(szFullFileName) - j)
                        If m_hashTblImg.Contains(szExt) = False Then
                            If lstRemote.View = View.LargeIcon Then
                                associateIcon(szExt, lstRemote, imgLstIcons, m_hashTblImg, lstItem.Index, True)
                            Else
                                associateIcon(szExt, lstRemote, imgLstIcons, m_hashTblImg, lstItem.Index)
                            End If
                            m_hashTblImg.Add(szExt, imgLstIcons.Images.Count - 1)
                        Else
                            lstItem.ImageIndex = CType(m_hashTblImg(szExt), Integer)
                        End If
                    Else
                        ' Extensionless files are not cached here either, so each one adds its own
                        ' image.
                        If lstRemote.View = View.LargeIcon Then
                            associateIcon(Nothing, lstRemote, imgLstIcons, m_hashTblImg, lstItem.Index, True)
                        Else
                            associateIcon(Nothing, lstRemote, imgLstIcons, m_hashTblImg, lstItem.Index)
                        End If
                    End If
                    c = c + 1
                End If
            End If
		Next


	End Function
End Module
End Namespace
