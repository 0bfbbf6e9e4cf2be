' Declares, in a partial form class, the menu items, context menus, toolbar buttons, one toolbar
' and a save dialog that the form's event handlers can bind to. Every field is Friend and
' WithEvents, so code in the same assembly can reach it, and a Handles clause naming it attaches
' to whatever instance the field currently holds. No field is assigned here, so each stays Nothing
' until the control is created and stored, and Handles-bound handlers do nothing before that.
' Option Strict On forbids implicit narrowing conversions and late binding, and Option Explicit On
' requires every variable to be declared.
Option Explicit On 
Option Strict On

Imports System
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports AutoFTPManager.SystemAPIs
Imports AutoFTPManager.Globals

Namespace AutoFTPManager
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Component Designer Generated Code"
    ''' <summary>
    ''' Storing a new MenuItem in one of these WithEvents fields detaches Handles-bound handlers
    ''' from the old item and attaches them to the new one, so swapping an item at run time keeps
    ''' its handlers; setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents mnuViewGo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewGoBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewGoForward As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewGoOneLevelUp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditProfProps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditProfDel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsScheduler As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsFileAssocs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsFilter As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu raises Popup before it is shown, which lets the enabled or checked state of
    ''' its MenuItem children be set just before display.
    ''' </summary>
    Friend WithEvents cmnViewList As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnSysTray As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnSysTrayRestore As System.Windows.Forms.MenuItem
    Friend WithEvents cmnSysTrayExit As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ToolBarButton has no click event of its own; clicks arrive through the owning ToolBar's
    ''' ButtonClick event, whose arguments carry the pressed button, so telling buttons apart means
    ''' comparing e.Button with these fields.
    ''' </summary>
    Friend WithEvents tbNewProfile As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbViewProfile As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDelProfile As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSynchronize As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbFileManager As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbComparator As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbBackup As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbScheduler As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFileProfActionsSaveLog As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' ShowDialog on a SaveFileDialog returns a DialogResult, and FileName only holds a chosen path
    ''' when that result is OK; on Cancel nothing should be written.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileMUpload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileMDownload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileMDelete As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' tlbFileManager is the only ToolBar declared here; a ToolBarButton appears and raises
    ''' ButtonClick only after it is added to some toolbar's Buttons collection.
    ''' </summary>
    Friend WithEvents tlbFileManager As System.Windows.Forms.ToolBar
    Friend WithEvents cmnuFMLarge As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFMSmall As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFMList As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFMDetails As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsApplyActions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRename As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewProfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClearAllMarks As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbForward As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbOneLevelUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbUpload As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDownload As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbMarkForUpload As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbMarkForDownload As System.Windows.Forms.ToolBarButton
#End Region
End Class
End Namespace
