' Declares, for the main form class, the references to toolbar buttons, menu items, two context
' menus and an image list, all Friend and WithEvents. Because they are WithEvents, any method of
' the class whose Handles clause names one of these fields is attached to whatever object the
' field currently holds. Reassigning a field moves those handlers to the new object. Each field is
' Nothing until assigned, so touching one earlier throws NullReferenceException.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.Control
Imports System.Globalization.CultureInfo
Imports DirectoryComparision
Imports AFMUIFTP
Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Forms Designer generated code "
    ''' <summary>
    ''' Friend scope lets any type in the same assembly reach these controls directly. ToolBarButton
    ''' raises only Disposed itself, because clicks arrive through the owning ToolBar's ButtonClick
    ''' event, so WithEvents gives button handlers little here.
    ''' </summary>
    Friend WithEvents tbMarkForDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbApplyActions As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbClearMark As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbFilter As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbViews As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' The numbered MenuItem fields keep their names as they stand. As MenuItem instances they can
    ''' raise Click, Popup and Select, which any handler wired with Handles will receive.
    ''' </summary>
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuFileManager As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSynchr As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem48 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpTutorial As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpTutAtStartUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsAutoNavigation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditInvertSelection As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem47 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenWith As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileQuickConnect As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuQuickConnect As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem51 As System.Windows.Forms.MenuItem
    Friend WithEvents tbQuickConnect As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuToolsConvert As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuConvert As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu raises Popup before it is shown and Collapse after it closes, so
    ''' state-dependent items can be refreshed in a Popup handler.
    ''' </summary>
    Friend WithEvents cmnTransferMode As System.Windows.Forms.ContextMenu
    Friend WithEvents tbTransferMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuToolsTransferMode As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The Auto, ASCII and Binary choices appear twice, as mnuToolsTransferMode items and as
    ''' cMnuTransferMode items. They are separate fields, so a handler bound to one responds to the
    ''' other only if its Handles clause names both.
    ''' </summary>
    Friend WithEvents mnuToolsTransferModeAuto As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsTransferModeASCII As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsTransferModeBinary As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuTransferModeAuto As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuTransferModeASCII As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuTransferModeBinary As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cMnuBackup As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuCleanup As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuCompareFiles As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpEnterSerial As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpSupportForums As System.Windows.Forms.MenuItem
    Friend WithEvents mnucontacttechsupport As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The profile items differ only in case from each other, for example CMnuDuplicateProfile and
    ''' Mnuduplicateprofile. Visual Basic identifiers are case-insensitive, so each pair still needs
    ''' distinct spelling beyond case, as these have.
    ''' </summary>
    Friend WithEvents CMnuDuplicateProfile As System.Windows.Forms.MenuItem
    Friend WithEvents Mnuduplicateprofile As System.Windows.Forms.MenuItem
    Friend WithEvents CMnuconvertquickconnect As System.Windows.Forms.MenuItem
    Friend WithEvents MnuConvertAutomationProfile As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProfile As System.Windows.Forms.MenuItem
    Friend WithEvents MnuQuickStart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProfActionsSynchPreview As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSynchrPreview As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' An ImageList supplies images by index or key to any control whose ImageList property refers
    ''' to it. Reordering its images changes what every index-based reference shows.
    ''' </summary>
    Friend WithEvents imlScheduler As System.Windows.Forms.ImageList
    Friend WithEvents CMenuSchedules As System.Windows.Forms.ContextMenu
    Friend WithEvents cMnuSAddtask As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSSep1 As System.Windows.Forms.MenuItem

#End Region
End Class
End Namespace
