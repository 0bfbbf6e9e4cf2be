' Declares the designer-managed child controls of cFMControls: a bottom panel, a local list view,
' a horizontal splitter, small and large image lists for the local and remote sides, and local and
' remote heading labels.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports AccTreeView
Imports if2l.ActiveDirectory
Imports Microsoft.VisualBasic.FileIO

Namespace AutoFTPManager
Partial Public Class cFMControls
    Inherits System.Windows.Forms.Control

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets any part of this partial class attach handlers to these controls' events
    ''' through Handles clauses.
    ''' </summary>
    Private WithEvents pnlFMBottom As System.Windows.Forms.Panel
    Private WithEvents lstFMLocal As System.Windows.Forms.ListView
    Private WithEvents spltFMHorizontal As System.Windows.Forms.Splitter
    Private WithEvents imlFMRemoteSmall As System.Windows.Forms.ImageList
    Private WithEvents imlFMRemoteLarge As System.Windows.Forms.ImageList
    Private WithEvents imlFMLocalSmall As System.Windows.Forms.ImageList
    Private WithEvents imlFMLocalLarge As System.Windows.Forms.ImageList
    Private WithEvents lblLocalHeading As System.Windows.Forms.Label
    Private WithEvents lblRemoteHeading As System.Windows.Forms.Label
#End Region


End Class
End Namespace
