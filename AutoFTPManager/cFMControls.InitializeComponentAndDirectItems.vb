' Builds the control's context menus, view submenus, state image list and log box, then turns the
' remote list's selection into transfer records. Each selected entry becomes a download or delete
' record whose path is the current remote folder joined to the item text, with directory and link
' status read from the permission sub-item. Queued download records are checked against the queued
' download and remote delete lists and marked with state image 1. Direct records go into two
' shared arrays that ExecuteDirectOperations hands to one cDownLoader. That method resets both
' arrays to Nothing afterwards, so the add routines must fill them again before each run.
Option Strict Off
Option Explicit On 
Imports AutoFTPManager.AFMProfileFunctions
Imports AutoFTPManager.AFMFTP
Imports System.Threading
Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

#Region "Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(cFMControls))
        Me.CMnuRtClickRem = New System.Windows.Forms.ContextMenu
        Me.CmnuRemViews = New System.Windows.Forms.MenuItem
        Me.CMViewRemLarge = New System.Windows.Forms.MenuItem
        Me.CMViewRemSmall = New System.Windows.Forms.MenuItem
        Me.CMViewRemList = New System.Windows.Forms.MenuItem
        Me.CMViewRemDet = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklv = New System.Windows.Forms.ContextMenu
        Me.cmnuviews = New System.Windows.Forms.MenuItem
        Me.cmnularge = New System.Windows.Forms.MenuItem
        Me.cmnusmall = New System.Windows.Forms.MenuItem
        Me.cmnulist = New System.Windows.Forms.MenuItem
        Me.cmnudetails = New System.Windows.Forms.MenuItem
        Me.CmenuViews = New System.Windows.Forms.ContextMenu
        Me.MnuSmIcon = New System.Windows.Forms.MenuItem
        Me.MnuLargeIcon = New System.Windows.Forms.MenuItem
        Me.MnuLst = New System.Windows.Forms.MenuItem
        Me.MnuDetails = New System.Windows.Forms.MenuItem
        Me.CMnuViewsRem = New System.Windows.Forms.ContextMenu
        Me.mnuSmIcRem = New System.Windows.Forms.MenuItem
        Me.MnuLargeIcRem = New System.Windows.Forms.MenuItem
        Me.MnuLstRem = New System.Windows.Forms.MenuItem
        Me.MnuDetRem = New System.Windows.Forms.MenuItem
        Me.ImgStateLoc = New System.Windows.Forms.ImageList(Me.components)
        Me.CMnuRtClicklvItemRem = New System.Windows.Forms.ContextMenu
        Me.CMnuRtClicklvItemRemOpen = New System.Windows.Forms.MenuItem
        Me.cmnuRRefresh = New System.Windows.Forms.MenuItem
        Me.cmnuROpenWith = New System.Windows.Forms.MenuItem
        Me.cmnuRSprt = New System.Windows.Forms.MenuItem
        Me.cmnudownload = New System.Windows.Forms.MenuItem
        Me.cmnudelrem = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemMarkDownLoad = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemMarkDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.cMnuclearrem = New System.Windows.Forms.MenuItem
        Me.cmnuNewSeparator = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemCreateFolder = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemRename = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmnupropsrem = New System.Windows.Forms.MenuItem
        Me.cmnuNewRemEditSeparator = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemCopy = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemRemPaste = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocCreateFolder = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocRename = New System.Windows.Forms.MenuItem
        Me.cmnuNewLocSeparator = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLoc = New System.Windows.Forms.ContextMenu
        Me.CMnuRtClicklvItemLocOpen = New System.Windows.Forms.MenuItem
        Me.cmnuLRefresh = New System.Windows.Forms.MenuItem
        Me.cmnuLOpenWith = New System.Windows.Forms.MenuItem
        Me.cmnuLSprt = New System.Windows.Forms.MenuItem
        Me.cmnuUpload = New System.Windows.Forms.MenuItem
        Me.cmnuDel = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocMarkUpload = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocMarkDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.cmnuclearloc = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.cmnuprops = New System.Windows.Forms.MenuItem
        Me.cmnuNewLocEditSeparator = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocCopy = New System.Windows.Forms.MenuItem
        Me.CMnuRtClicklvItemLocPaste = New System.Windows.Forms.MenuItem
        Me.CMnuRtClickItemlocCompDate = New System.Windows.Forms.MenuItem
        Me.CMnuRtClickItemremCompDate = New System.Windows.Forms.MenuItem
        Me.CMnuRtClickItemlocSelectAll = New System.Windows.Forms.MenuItem
        Me.CMnuRtClickItemremSelectAll = New System.Windows.Forms.MenuItem
        Me.rtbEventLog = New System.Windows.Forms.RichTextBox
        Me.lblRemoteListHideChild = New System.Windows.Forms.Label
        '
        'CmnuRemViews
        '
        Me.CmnuRemViews.Index = 1
        Me.CmnuRemViews.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CMViewRemLarge, Me.CMViewRemSmall, Me.CMViewRemList, Me.CMViewRemDet})
        Me.CmnuRemViews.Text = "&View"
        '
        'CMViewRemLarge
        '
        Me.CMViewRemLarge.Index = 0
        Me.CMViewRemLarge.RadioCheck = True
        Me.CMViewRemLarge.Text = "Lar&ge Icons"
        '
        'CMViewRemSmall
        '
        Me.CMViewRemSmall.Index = 1
        Me.CMViewRemSmall.RadioCheck = True
        Me.CMViewRemSmall.Text = "S&mall Icons"
        Me.CMViewRemSmall.Visible = False
        '
        'CMViewRemList
        '
        Me.CMViewRemList.Index = 2
        Me.CMViewRemList.RadioCheck = True
        Me.CMViewRemList.Text = "&List"
        '
        'CMViewRemDet
        '
        Me.CMViewRemDet.Index = 3
        Me.CMViewRemDet.RadioCheck = True
        Me.CMViewRemDet.Text = "&Details"
        '
        'cmnuviews
        '
        Me.cmnuviews.Index = 1
        Me.cmnuviews.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnularge, Me.cmnusmall, Me.cmnulist, Me.cmnudetails})
        Me.cmnuviews.Text = "View"
        '
        'cmnularge
        '
        Me.cmnularge.Index = 0
        Me.cmnularge.RadioCheck = True
        Me.cmnularge.Text = "Large Icons"
        '
        'cmnusmall
        '
        Me.cmnusmall.Index = 1
        Me.cmnusmall.RadioCheck = True
        Me.cmnusmall.Text = "Small Icons"
        Me.cmnusmall.Visible = False
        '
        'cmnulist
        '
        Me.cmnulist.Index = 2
        Me.cmnulist.RadioCheck = True
        Me.cmnulist.Text = "List"
        '
        'cmnudetails
        '
        Me.cmnudetails.Index = 3
        Me.cmnudetails.RadioCheck = True
        Me.cmnudetails.Text = "Details"
        '
        'CmenuViews
        '
        Me.CmenuViews.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuSmIcon, Me.MnuLargeIcon, Me.MnuLst, Me.MnuDetails})
        '
        'MnuSmIcon
        '
        Me.MnuSmIcon.Index = 0
        Me.MnuSmIcon.Text = "Small Icon"
        '
        'MnuLargeIcon
        '
        Me.MnuLargeIcon.Index = 1
        Me.MnuLargeIcon.Text = "Large Icon"
        '
        'MnuLst
        '
        Me.MnuLst.Index = 2
        Me.MnuLst.Text = "List"
        '
        'MnuDetails
        '
        Me.MnuDetails.Checked = True
        Me.MnuDetails.Index = 3
        Me.MnuDetails.RadioCheck = True
        Me.MnuDetails.Text = "Details"
        '
        'CMnuViewsRem
        '
        Me.CMnuViewsRem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSmIcRem, Me.MnuLargeIcRem, Me.MnuLstRem, Me.MnuDetRem})
        '
        'mnuSmIcRem
        '
        Me.mnuSmIcRem.Index = 0
        Me.mnuSmIcRem.Text = "Small Icon"
        '
        'MnuLargeIcRem
        '
        Me.MnuLargeIcRem.Index = 1
        Me.MnuLargeIcRem.Text = "Large Icons"
        '
        'MnuLstRem
        '
        Me.MnuLstRem.Index = 2
        Me.MnuLstRem.Text = "List"
        '
        'MnuDetRem
        '
        Me.MnuDetRem.Checked = True
        Me.MnuDetRem.Index = 3
        Me.MnuDetRem.RadioCheck = True
        Me.MnuDetRem.Text = "Details"
        '
        'ImgStateLoc
        '
        Me.ImgStateLoc.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgStateLoc.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgStateLoc.ImageStream = CType(resources.GetObject("ImgStateLoc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgStateLoc.TransparentColor = System.Drawing.Color.Transparent
        '
        'CMnuRtClicklvItemRem
        '
        Me.CMnuRtClicklvItemRem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CMnuRtClicklvItemRemOpen, Me.CmnuRemViews, Me.cmnuROpenWith, Me.cmnuRRefresh, Me.cmnuRSprt, Me.cmnudownload, Me.cmnudelrem, Me.MenuItem3, Me.CMnuRtClicklvItemRemMarkDownLoad, Me.CMnuRtClicklvItemRemMarkDelete, Me.MenuItem4, Me.cMnuclearrem, Me.cmnuNewSeparator, Me.CMnuRtClicklvItemRemCreateFolder, Me.CMnuRtClicklvItemRemRename, Me.MenuItem2, Me.cmnupropsrem, Me.cmnuNewRemEditSeparator, Me.CMnuRtClicklvItemRemCopy, Me.CMnuRtClicklvItemRemPaste, Me.CMnuRtClickItemremCompDate, Me.CMnuRtClickItemremSelectAll})
        '
        'CMnuRtClicklvItemRemOpen
        '
        Me.CMnuRtClicklvItemRemOpen.Index = 0
        Me.CMnuRtClicklvItemRemOpen.Text = "&Open"
        '
        'cmnuROpenWith
        '
        Me.cmnuROpenWith.Index = 2
        Me.cmnuROpenWith.Text = "Open &With..."
        '
        'cmnuRRefresh
        '
        Me.cmnuRRefresh.Index = 3
        Me.cmnuRRefresh.Text = "R&efresh"
        '
        'cmnuRSprt
        '
        Me.cmnuRSprt.Index = 4
        Me.cmnuRSprt.Text = "-"
        '
        'cmnudownload
        '
        Me.cmnudownload.Index = 5
        Me.cmnudownload.Text = "Do&wnload"
        '
        'cmnudelrem
        '
        Me.cmnudelrem.Index = 6
        Me.cmnudelrem.Text = "&Delete"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 7
        Me.MenuItem3.Text = "-"
        '
        'CMnuRtClicklvItemRemMarkDownLoad
        '
        Me.CMnuRtClicklvItemRemMarkDownLoad.Index = 8
        Me.CMnuRtClicklvItemRemMarkDownLoad.Text = "Mark for Down&load"
        '
        'CMnuRtClicklvItemRemMarkDelete
        '
        Me.CMnuRtClicklvItemRemMarkDelete.Index = 9
        Me.CMnuRtClicklvItemRemMarkDelete.Text = "Mark for Dele&te"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 10
        Me.MenuItem4.Text = "-"
        '
        'cMnuclearrem
        '
        Me.cMnuclearrem.Index = 11
        Me.cMnuclearrem.Text = "&Clear Mark"
        '
        'cmnuNewSeparator
        '
        Me.cmnuNewSeparator.Index = 12
        Me.cmnuNewSeparator.Text = "-"
        '
        'CMnuRtClicklvItemRemCreateFolder
        '
        Me.CMnuRtClicklvItemRemCreateFolder.Index = 13
        Me.CMnuRtClicklvItemRemCreateFolder.Text = "&New Folder"
        '
        'CMnuRtClicklvItemRemRename
        '
        Me.CMnuRtClicklvItemRemRename.Index = 14
        Me.CMnuRtClicklvItemRemRename.Text = "Rena&me"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 15
        Me.MenuItem2.Text = "-"
        '
        'cmnupropsrem
        '
        Me.cmnupropsrem.Index = 16
        Me.cmnupropsrem.Text = "P&roperties"
        '
        'cmnuNewRemEditSeparator
        '
        Me.cmnuNewRemEditSeparator.Index = 17
        Me.cmnuNewRemEditSeparator.Text = "-"
        '
        'CMnuRtClicklvItemRemCopy
        '
        Me.CMnuRtClicklvItemRemCopy.Index = 18
        Me.CMnuRtClicklvItemRemCopy.Text = "&Copy"
        '
        'CMnuRtClicklvItemRemPaste
        '
        Me.CMnuRtClicklvItemRemPaste.Index = 19
        Me.CMnuRtClicklvItemRemPaste.Text = "&Paste"
        '
        'CMnuRtClickItemremCompDate
        '
        Me.CMnuRtClickItemremCompDate.Index = 21
        Me.CMnuRtClickItemremCompDate.Text = "&Compare Folder"
        '
        'CMnuRtClickItemremSelectAll
        '
        Me.CMnuRtClickItemremSelectAll.Index = 20
        Me.CMnuRtClickItemremSelectAll.Text = "&Select All"
        '
        'CMnuRtClicklvItemLocCreateFolder
        '
        Me.CMnuRtClicklvItemLocCreateFolder.Index = 12
        Me.CMnuRtClicklvItemLocCreateFolder.Text = "&New Folder"
        '
        'CMnuRtClicklvItemLocRename
        '
        Me.CMnuRtClicklvItemLocRename.Index = 13
        Me.CMnuRtClicklvItemLocRename.Text = "Rena&me"
        '
        'cmnuNewLocSeparator
        '
        Me.cmnuNewLocSeparator.Index = 11
        Me.cmnuNewLocSeparator.Text = "-"
        '
        'CMnuRtClicklvItemLoc
        '
        Me.CMnuRtClicklvItemLoc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CMnuRtClicklvItemLocOpen, Me.cmnuviews, Me.cmnuLOpenWith, Me.cmnuLRefresh, Me.cmnuLSprt, Me.cmnuUpload, Me.cmnuDel, Me.MenuItem5, Me.CMnuRtClicklvItemLocMarkUpload, Me.CMnuRtClicklvItemLocMarkDelete, Me.MenuItem6, Me.cmnuclearloc, Me.cmnuNewLocSeparator, Me.CMnuRtClicklvItemLocCreateFolder, Me.CMnuRtClicklvItemLocRename, Me.MenuItem16, Me.cmnuprops, Me.cmnuNewLocEditSeparator, Me.CMnuRtClicklvItemLocCopy, Me.CMnuRtClicklvItemLocPaste, Me.CMnuRtClickItemlocCompDate, Me.CMnuRtClickItemlocSelectAll})
        '
        'CMnuRtClicklvItemLocOpen
        '
        Me.CMnuRtClicklvItemLocOpen.Index = 0
        Me.CMnuRtClicklvItemLocOpen.Text = "&Open"
        '
        'cmnuLOpenWith
        '
        Me.cmnuLOpenWith.Index = 2
        Me.cmnuLOpenWith.Text = "Open &With..."
        '
        'cmnuLRefresh
        '
        Me.cmnuLRefresh.Index = 3
        Me.cmnuLRefresh.Text = "R&efresh"
        '
        'cmnuLSprt
        '
        Me.cmnuLSprt.Index = 4
        Me.cmnuLSprt.Text = "-"
        '
        'cmnuUpload
        '
        Me.cmnuUpload.Index = 5
        Me.cmnuUpload.Text = "&Upload"
        '
        'cmnuDel
        '
        Me.cmnuDel.Index = 6
        Me.cmnuDel.Text = "&Delete"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 7
        Me.MenuItem5.Text = "-"
        '
        'CMnuRtClicklvItemLocMarkUpload
        '
        Me.CMnuRtClicklvItemLocMarkUpload.Index = 8
        Me.CMnuRtClicklvItemLocMarkUpload.Text = "Mark for Up&load"
        '
        'CMnuRtClicklvItemLocMarkDelete
        '
        Me.CMnuRtClicklvItemLocMarkDelete.Index = 9
        Me.CMnuRtClicklvItemLocMarkDelete.Text = "Mark for Dele&te"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 10
        Me.MenuItem6.Text = "-"
        '
        'cmnuclearloc
        '
        Me.cmnuclearloc.Index = 11
        Me.cmnuclearloc.Text = "&Clear Mark"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 15
        Me.MenuItem16.Text = "-"
        '
        'cmnuprops
        '
        Me.cmnuprops.Index = 16
        Me.cmnuprops.Text = "P&roperties"
        '
        'cmnuNewLocEditSeparator
        '
        Me.cmnuNewLocEditSeparator.Index = 17
        Me.cmnuNewLocEditSeparator.Text = "-"
        '
        'CMnuRtClicklvItemLocCopy
        '
        Me.CMnuRtClicklvItemLocCopy.Index = 18
        Me.CMnuRtClicklvItemLocCopy.Text = "&Copy"
        '
        'CMnuRtClicklvItemLocPaste
        '
        Me.CMnuRtClicklvItemLocPaste.Index = 19
        Me.CMnuRtClicklvItemLocPaste.Text = "&Paste"
        '
        'CMnuRtClickItemlocCompDate
        '
        Me.CMnuRtClickItemlocCompDate.Index = 21
        Me.CMnuRtClickItemlocCompDate.Text = "&Compare Folder"
        '
        'CMnuRtClickItemlocSelectAll
        '
        Me.CMnuRtClickItemlocSelectAll.Index = 20
        Me.CMnuRtClickItemlocSelectAll.Text = "&Select All"
        '
        'rtbEventLog
        '
        Me.rtbEventLog.Location = New System.Drawing.Point(397, 543)
        Me.rtbEventLog.Name = "rtbEventLog"
        Me.rtbEventLog.ReadOnly = True
        Me.rtbEventLog.TabIndex = 0
        Me.rtbEventLog.Text = ""
        '
        'lblRemoteListHideChild
        '
        Me.lblRemoteListHideChild.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRemoteListHideChild.Location = New System.Drawing.Point(508, 543)
        Me.lblRemoteListHideChild.Name = "lblRemoteListHideChild"
        Me.lblRemoteListHideChild.TabIndex = 0
    End Sub
#End Region


#Region "Accessor routine for startstop button"
    ''' <summary>
    ''' Marks the selected remote entries for later download. Entries whose permission column
    ''' (sub-item 4) starts with "l" are links and are skipped. With bIsDestinationStated set, each
    ''' record also gets the current local path as its destination and the current remote folder as
    ''' its parent; otherwise both stay Nothing.
    ''' </summary>
    Private Sub DownLoadClicked(ByVal bIsDestinationStated As Boolean)
        Dim sTemp() As String
        Dim sRemDate As String
        Dim oListItem As System.Windows.Forms.ListViewItem
        ' The same two record variables serve every selected item, and each field that is read
        ' later is reassigned on every pass.
        Dim oDeleteRec As modProfile.udtDeleteRec
        Dim oDownLoadRec As modProfile.udtDownLoadRec
        Dim sTargetDir As String

        ' The two branches differ only in the destination and parent fields; the link skip, the
        ' directory test and the duplicate check are the same in both.
        If bIsDestinationStated = False Then
            For Each oListItem In lstFMRemote.SelectedItems
                If oListItem.SubItems(4).Text.StartsWith("l") = False Then
                    ' The join is used as is here; if the address bar entry already ends in "/",
                    ' the name carries a doubled slash, unlike in AddDirectDeleteItems.
                    oDownLoadRec.m_sName = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
                    ' The delete record is filled only so its path can be looked up in the remote
                    ' delete list; this routine never stores it.
                    oDeleteRec.m_sPath = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
                    ' Any "d" in the permission text counts as a directory, not only a leading
                    ' one.
                    If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
                        oDownLoadRec.m_bIsDirectory = True
                        oDeleteRec.m_bIsDirectory = True
                    Else
                        oDownLoadRec.m_bIsDirectory = False
                        oDeleteRec.m_bIsDirectory = False
                    End If
                    ' Val reads only the leading number of the size column, so a blank or
                    ' non-numeric size becomes 0.
                    oDownLoadRec.m_nFileSize = CLng(Val(oListItem.SubItems(1).Text))
                    oDownLoadRec.m_sDestDir = Nothing
                    oDownLoadRec.m_sParentDir = Nothing
                    ' The date is copied as the raw text of sub-item 3, with no parsing.
                    oDownLoadRec.m_sDate = oListItem.SubItems(3).Text
                    ' An entry is queued only if it is neither queued for download nor marked for
                    ' remote delete. State image 1 shows the mark in the list.
                    If IsDownLoadItemPresent(oDownLoadRec) = False And IsRemoteDeleteItemPresent(oDeleteRec) = False Then
                        AddDownLoadItem(oDownLoadRec)
                        oListItem.StateImageIndex = 1
                    End If
                End If
            Next
        Else
            For Each oListItem In lstFMRemote.SelectedItems
                If oListItem.SubItems(4).Text.StartsWith("l") = False Then
                    oDownLoadRec.m_sName = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
                    oDeleteRec.m_sPath = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
                    If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
                        oDownLoadRec.m_bIsDirectory = True
                        oDeleteRec.m_bIsDirectory = True
                    Else
                        oDownLoadRec.m_bIsDirectory = False
                        oDeleteRec.m_bIsDirectory = False
                    End If
                    oDownLoadRec.m_nFileSize = CLng(Val(oListItem.SubItems(1).Text))
                    ' Both values are read again for each item, so every record in one call gets
                    ' the same local destination and remote parent.
                    oDownLoadRec.m_sDestDir = GetPathForList()
                    oDownLoadRec.m_sParentDir = GetLastItemFromRemoteAddressbar()
                    oDownLoadRec.m_sDate = oListItem.SubItems(3).Text
                    ' VB And does not short-circuit, so both lookups always run even when the
                    ' first already finds the entry.
                    If IsDownLoadItemPresent(oDownLoadRec) = False And IsRemoteDeleteItemPresent(oDeleteRec) = False Then
                        AddDownLoadItem(oDownLoadRec)
                        oListItem.StateImageIndex = 1
                    End If
                End If
            Next
        End If

    End Sub

#End Region

#Region "Accessor routine for add to queue button"
    ''' <summary>
    ''' Queues the selected entries for download without a destination. Unlike DownLoadClicked,
    ''' links are kept: their name is replaced by ResolveLink's result and they are treated as
    ''' directories.
    ''' </summary>
    Private Sub AddQueueDataTransferItems()
        Dim sTemp() As String
        Dim sRemDate As String
        Dim oListItem As System.Windows.Forms.ListViewItem
        Dim oDeleteRec As modProfile.udtDeleteRec
        Dim oDownLoadRec As modProfile.udtDownLoadRec
        Dim sTargetDir As String

        For Each oListItem In lstFMRemote.SelectedItems

            oDownLoadRec.m_sName = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
            oDeleteRec.m_sPath = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
            ''Resolve symlinks
            If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
                oDownLoadRec.m_bIsDirectory = True
                oDeleteRec.m_bIsDirectory = True
            ElseIf oListItem.SubItems(4).Text.StartsWith("l") Then
                ' ResolveLink's result replaces the folder-qualified path entirely, and it is
                ' called once for each of the two records.
                oDownLoadRec.m_sName = ResolveLink(oListItem.Text)
                oDeleteRec.m_sPath = ResolveLink(oListItem.Text)
                oDownLoadRec.m_bIsDirectory = True
                oDeleteRec.m_bIsDirectory = True
            Else
                oDownLoadRec.m_bIsDirectory = False
                oDeleteRec.m_bIsDirectory = False
            End If
            ' For a link, the size is whatever the size column shows for the link entry itself.
            oDownLoadRec.m_nFileSize = CLng(Val(oListItem.SubItems(1).Text))
            oDownLoadRec.m_sDestDir = Nothing
            oDownLoadRec.m_sParentDir = Nothing
            oDownLoadRec.m_sDate = oListItem.SubItems(3).Text
            ' This uses the same rule as DownLoadClicked: it skips entries already queued for
            ' download or marked for remote delete, and marks each added one with state image 1.
            If IsDownLoadItemPresent(oDownLoadRec) = False And IsRemoteDeleteItemPresent(oDeleteRec) = False Then
                AddDownLoadItem(oDownLoadRec)
                oListItem.StateImageIndex = 1

            End If
            
        Next
    End Sub
#End Region

#Region "Accessor routine for Direct button"
    ''' <summary>
    ''' Builds the direct download list, with the current local path as destination. Duplicates are
    ''' checked only against that list, not against any delete list.
    ''' </summary>
    Private Sub AddDirectDataTransferItems()
        Dim sTemp() As String
        Dim sRemDate As String
        Dim oListItem As System.Windows.Forms.ListViewItem
        Dim oDeleteRec As modProfile.udtDeleteRec
        Dim oDownLoadRec As modProfile.udtDownLoadRec
        Dim sTargetDir As String

        ' No state image is set here, so direct items get no mark in the list.
        For Each oListItem In lstFMRemote.SelectedItems

            oDownLoadRec.m_sName = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
            oDeleteRec.m_sPath = GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text
            ''Resolve symlinks
            If InStr(oListItem.SubItems(4).Text, "d") > 0 Then
                oDownLoadRec.m_bIsDirectory = True
                oDeleteRec.m_bIsDirectory = True
            ElseIf oListItem.SubItems(4).Text.StartsWith("l") Then
                oDownLoadRec.m_sName = ResolveLink(oListItem.Text)
                oDeleteRec.m_sPath = ResolveLink(oListItem.Text)
                oDownLoadRec.m_bIsDirectory = True
                oDeleteRec.m_bIsDirectory = True
            Else
                oDownLoadRec.m_bIsDirectory = False
                oDeleteRec.m_bIsDirectory = False
            End If
            oDownLoadRec.m_nFileSize = CLng(Val(oListItem.SubItems(1).Text))
            ' Destination and parent are filled the same way as in DownLoadClicked's
            ' destination-stated branch.
            oDownLoadRec.m_sDestDir = GetPathForList()
            oDownLoadRec.m_sParentDir = GetLastItemFromRemoteAddressbar()
            oDownLoadRec.m_sDate = oListItem.SubItems(3).Text
            If IsDirectDownLoadItemPresent(oDownLoadRec) = False Then
                AddDirectDownLoadItem(oDownLoadRec)
            End If

        Next
    End Sub
#End Region

#Region "Accessor routine for adding delete items to list"
    ''' <summary>
    ''' Grows the array by one slot and stores the record in the last slot. Nothing gives one slot.
    ''' Otherwise ReDim Preserve to the old length adds one element: a length of 3 becomes 4, with
    ''' the new record at index 3.
    ''' </summary>
    Private Function AddToDirectRemoteDelete(ByVal oDeleteRec As modProfile.udtDeleteRec) As Integer
        If oDirectRemoteDeleteList Is Nothing Then
            ReDim oDirectRemoteDeleteList(0)
        ElseIf oDirectRemoteDeleteList.Length = 1 Then
            ReDim Preserve oDirectRemoteDeleteList(1)
        Else
            ReDim Preserve oDirectRemoteDeleteList(oDirectRemoteDeleteList.Length)
        End If

        ' After the resize, UBound is the index of the new slot, so the record always goes at the
        ' end.
        oDirectRemoteDeleteList(UBound(oDirectRemoteDeleteList)) = oDeleteRec

    End Function
#End Region

#Region "Accessor routine for adding delete items to list"
    ''' <summary>
    ''' Turns the selected remote entries into direct delete records, skipping any path already
    ''' present in either direct list.
    ''' </summary>
    Private Sub AddDirectDeleteItems()
        Dim oListItem As System.Windows.Forms.ListViewItem
        Dim oDeleteRec As modProfile.udtDeleteRec
        Dim oDownLoadRec As modProfile.udtDownLoadRec

        For Each oListItem In lstFMRemote.SelectedItems
            ' Joining at the root gives "//name". The Replace turns it into "/name", so the path
            ' check in IsDirectRemoteDeleteItemPresent matches paths joined either way.
            oDeleteRec.m_sPath = (GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text).Replace("//", "/")
            ' This record is built only so IsDirectDownLoadItemPresent can check the same
            ' collapsed path against the direct download list.
            oDownLoadRec.m_sName = (GetLastItemFromRemoteAddressbar() & "/" & oListItem.Text).Replace("//", "/")
            ' Here directories and links are detected by the first character only, and links are
            ' deleted as directories.
            If oListItem.SubItems(4).Text.StartsWith("d") Or oListItem.SubItems(4).Text.StartsWith("l") Then
                oDeleteRec.m_bIsDirectory = True
                oDownLoadRec.m_bIsDirectory = True
            Else
                oDeleteRec.m_bIsDirectory = False
                oDownLoadRec.m_bIsDirectory = False
            End If
            ' An entry already in the direct delete list or the direct download list is not added
            ' again.
            If IsDirectRemoteDeleteItemPresent(oDeleteRec) = False And IsDirectDownLoadItemPresent(oDownLoadRec) = False Then
                AddToDirectRemoteDelete(oDeleteRec)
            End If
        Next

    End Sub
#End Region

#Region "Paths of the files that are marked for delettion"
    ''' <summary>
    ''' Matches on path only. The directory flag is ignored, and an empty list (Nothing) reports
    ''' False.
    ''' </summary>
    Private Function IsDirectRemoteDeleteItemPresent(ByVal oDeleteRec As modProfile.udtDeleteRec) As Boolean
        Dim nIndex As Int32
        If oDirectRemoteDeleteList Is Nothing Then Return False

        ' A linear scan in which the first path match returns True; if the loop ends without a
        ' match, the function's default value, False, is returned.
        For nIndex = LBound(oDirectRemoteDeleteList) To UBound(oDirectRemoteDeleteList)
            If oDirectRemoteDeleteList(nIndex).m_sPath = oDeleteRec.m_sPath Then
                Return True
            End If
        Next
    End Function
#End Region

#Region "Accessor routine for the direct buttons"
    ''' <summary>
    ''' Both direct arrays are always processed, deletes first and then downloads, whichever
    ''' OperationType is given; the type only chooses the refresh and the final message. The
    ''' progress form m_oFrmProgress must already be assigned, because its labels are written
    ''' without a check.
    ''' </summary>
    Private Sub ExecuteDirectOperations(ByVal OperationType As RemoteOperation)
        Try
            If oDirectDownloadList Is Nothing = False And gRegStatus <> registration.Registered And False Then
                showNag()
            End If

            ' Both direct lists go to one downloader. Deletes run first, then downloads, and each
            ' Perform call returns the list that replaces the stored one.
            m_oDirectDownLoader = New cDownLoader(True, m_sProfileName, oDirectDownloadList, oDirectRemoteDeleteList, 0, CType(Nothing, cSocksFTPEngine), trvRemote, oTime)

            ' The labels are set before PerformDelete so the form shows the delete phase while it
            ' runs.
            m_oFrmProgress.lblFile.Text = "Starting delete operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for delete operations..."
            oDirectRemoteDeleteList = m_oDirectDownLoader.PerformDelete()

            ''Refresh listing
            If OperationType = RemoteOperation.Delete Then
                ' The flag is set only around this call so the handler knows to reload the remote
                ' listing.
                bRefreshRemoteListing = True
                cmbRemote_SelectedIndexChanged(cmbRemote, New System.EventArgs())
                bRefreshRemoteListing = False
            End If

            m_oFrmProgress.lblFile.Text = "Starting download operations, please wait..."
            m_oFrmProgress.lblOverall.Text = "Preparing for download operations..."
            ' Lets the label text repaint before the download step runs on this thread.
            System.Windows.Forms.Application.DoEvents()

            oDirectDownloadList = m_oDirectDownLoader.PerformDownLoad()
            ' Only a download run reloads the local combo's handler, just as only a delete run
            ' reloads the remote one.
            If OperationType = RemoteOperation.Download Then
                cmbLocal_SelectedIndexChanged(cmbLocal, New System.EventArgs())
            End If


            cmbLocal.SelectedIndex = cmbLocal.SelectedIndex

            m_oFrmProgress.m_bAbortThread = False
            m_oFrmProgress.lblFile.Text = ""
            m_oFrmProgress.lblOverall.Text = "Data Transfer Complete"
            If OperationType = RemoteOperation.Delete Then m_oFrmProgress.lblOverall.Text = "Deletion Complete"
            m_oFrmProgress.m_bAbortThread = False
            ' With auto-close checked, the progress form closes at once. Otherwise it stays open,
            ' with its title set to the profile description and the Cancel button relabelled as
            ' Close.
            If m_oFrmProgress.chkAutoClose.Checked = True Then
                m_oFrmProgress.m_bAbortThread = False
                m_oFrmProgress.Close()
            Else
                m_oFrmProgress.Text = GetProfileDescForName(m_sProfileName) & ": Operation Complete"
                m_oFrmProgress.btnCancel.Text = "&Close"
                Dim hWnd As System.IntPtr = m_oFrmProgress.Handle
                ' When the window stays open, flashing it signals that the operation has finished.
                FlashWnd(hWnd.ToInt32)
            End If

            ' The error log is shown after the progress form has either closed or switched to its
            ' finished state, and it receives the operation type.
            ShowRemoteErrorLog(OperationType)

            ' The bar is forced to 100 whatever the downloader reported.
            m_oFrmProgress.prgOverall.Value = 100
            ' Both lists are reset to Nothing, which the add and lookup routines treat as empty,
            ' so the next run starts clean.
            oDirectDownloadList = Nothing
            oDirectRemoteDeleteList = Nothing

        Catch obj As System.Threading.ThreadAbortException
            Throw obj
        End Try
    End Sub
#End Region


End Class
End Namespace
