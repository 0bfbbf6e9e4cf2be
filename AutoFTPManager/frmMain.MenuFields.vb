' Declares the form's menu items, a tray icon with its menu items, an image list and a panel as
' fields visible across the assembly that can raise events. Option Strict Off lets this part of
' the class use late binding and implicit narrowing conversions. Each field starts as Nothing, so
' it must be assigned before any of its members are used. Because every field is WithEvents,
' assigning a new object moves the handlers bound by Handles clauses from the old object to the
' new one.
Option Strict Off
Option Explicit On 

Namespace AutoFTPManager
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are MenuItem objects from the older MainMenu and ContextMenu API rather than
    ''' ToolStripMenuItem, so they raise Click, Popup and Select events and carry no image of their
    ''' own.
    ''' </summary>
    Friend WithEvents mnuFileProfActionsSynch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProfActionsStop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProfActionsPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProfActionsErrorLogClear As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Numbered names like this one say nothing about their role. Before renaming such a field,
    ''' find where it is assigned and which Handles clauses name it, because a Handles clause that
    ''' names a field that no longer exists fails to compile.
    ''' </summary>
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewQuickBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewErrorLog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsCleanup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsComparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEnableScheduler As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsAutoStart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsMinimize As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpHelpSection As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpRegister As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpNewVersion As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpNewsLetter As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem57 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A NotifyIcon stays in the notification area while Visible is True, even after the form is
    ''' hidden. It is removed only when Visible is set to False or the icon is disposed.
    ''' </summary>
    Friend WithEvents SysTrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuSysTrayRestore As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSysTrayExit As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' An ImageList gives its images to controls by index or key, so reordering its images changes
    ''' which picture each control that uses it shows.
    ''' </summary>
    Friend WithEvents imlFileManager As System.Windows.Forms.ImageList
    Friend WithEvents mnuFMFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFMView As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFMFTools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mnuFMHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' If the type of a WithEvents field changes, its Handles clauses may name only events of the
    ''' new type, and their handler signatures must match those events.
    ''' </summary>
    Friend WithEvents mnuFileUpload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDownload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileProps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClearAction As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSmallIcons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewLarge As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewDetails As System.Windows.Forms.MenuItem
End Class
End Namespace
