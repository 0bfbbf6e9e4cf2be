' Stand-in for the Crownwood Magic library (third-party Windows Forms tab and docking controls,
' not to be had here): Crownwood.Magic.Docking's DockingManager, Content, WindowContent and
' WindowContentTabbed, with the members and events that the program calls. A docking window is a
' panel docked at the side of the form, holding its contents one at a time, with a caption bar
' (title, close button, context menu) and a tab for each content.

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Crownwood.Magic.Common
Imports Crownwood.Magic.Menus

Namespace Crownwood.Magic.Docking

    Public Enum State
        DockLeft
    End Enum

    ''' <summary>
    ''' A control that the docking manager shows in a docking window, under a title.
    ''' </summary>
    Public Class Content
        Private ReadOnly m_oControl As System.Windows.Forms.Control
        Private ReadOnly m_sFullTitle As String
        Private m_szDisplaySize As New Size(150, 150)
        Private m_bCaptionBar As Boolean = True
        Private m_bCloseButton As Boolean = True
        Friend ReadOnly m_oImageList As ImageList
        Friend ReadOnly m_iImageIndex As Integer
        Friend m_oWindow As WindowContentTabbed
        Friend m_oPage As System.Windows.Forms.TabPage
        Friend m_bVisible As Boolean

        Friend Sub New(ByVal control As System.Windows.Forms.Control, ByVal title As String, ByVal imageList As ImageList, ByVal imageIndex As Integer)
            m_oControl = control
            m_sFullTitle = title
            m_oImageList = imageList
            m_iImageIndex = imageIndex
        End Sub

        Public ReadOnly Property Control() As System.Windows.Forms.Control
            Get
                Return m_oControl
            End Get
        End Property

        Public ReadOnly Property FullTitle() As String
            Get
                Return m_sFullTitle
            End Get
        End Property

        ''' <summary>
        ''' The size the content asks for when docked; a window docked at the side takes its width.
        ''' </summary>
        Public Property DisplaySize() As Size
            Get
                Return m_szDisplaySize
            End Get
            Set(ByVal value As Size)
                m_szDisplaySize = value
            End Set
        End Property

        Public Property CaptionBar() As Boolean
            Get
                Return m_bCaptionBar
            End Get
            Set(ByVal value As Boolean)
                m_bCaptionBar = value
                If m_oWindow IsNot Nothing Then m_oWindow.RefreshCaption()
            End Set
        End Property

        Public Property CloseButton() As Boolean
            Get
                Return m_bCloseButton
            End Get
            Set(ByVal value As Boolean)
                m_bCloseButton = value
                If m_oWindow IsNot Nothing Then m_oWindow.RefreshCaption()
            End Set
        End Property

        ''' <summary>
        ''' Makes a shown content the one its window shows.
        ''' </summary>
        Public Sub BringToFront()
            If m_oWindow IsNot Nothing AndAlso m_bVisible Then m_oWindow.SelectContent(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The contents of a docking manager.
    ''' </summary>
    Public Class ContentCollection
        Private ReadOnly m_oItems As New List(Of Content)

        ''' <summary>
        ''' Makes a content for the control; it shows once it is added to a window.
        ''' </summary>
        Public Function Add(ByVal control As System.Windows.Forms.Control, ByVal title As String, ByVal imageList As ImageList, ByVal imageIndex As Integer) As Content
            Dim c As New Content(control, title, imageList, imageIndex)
            m_oItems.Add(c)
            Return c
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_oItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Content
            Get
                Return m_oItems(index)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A docking window, the type that callers hold. Windows of the IDE style are all tabbed.
    ''' </summary>
    Public Class WindowContent
        Inherits ContainerControl
    End Class

    ''' <summary>
    ''' A docking window that shows one of its contents at a time and a tab for each shown content.
    ''' The content controls not in view are hidden, so each content's control reports through
    ''' Visible and VisibleChanged whether it is the one in view.
    ''' </summary>
    Public Class WindowContentTabbed
        Inherits WindowContent

        Private ReadOnly m_oManager As DockingManager
        Private ReadOnly m_oContents As New List(Of Content)
        Private m_oSelected As Content
        Private m_bArranging As Boolean
        Private ReadOnly m_pnlCaption As New Panel
        Private ReadOnly m_lblCaption As New Label
        Private ReadOnly m_lblClose As New Label
        Private ReadOnly m_pnlBody As New Panel
        Private ReadOnly m_tabStrip As New System.Windows.Forms.TabControl
        Private ReadOnly m_imlTabs As New ImageList
        Friend m_oSplitter As Splitter

        Friend Sub New(ByVal manager As DockingManager)
            m_oManager = manager
            m_lblCaption.Dock = DockStyle.Fill
            m_lblCaption.TextAlign = ContentAlignment.MiddleLeft
            m_lblCaption.BackColor = SystemColors.ActiveCaption
            m_lblCaption.ForeColor = SystemColors.ActiveCaptionText
            m_lblClose.Text = "x"
            m_lblClose.TextAlign = ContentAlignment.MiddleCenter
            m_lblClose.BorderStyle = BorderStyle.FixedSingle
            m_lblClose.BackColor = SystemColors.Control
            m_lblClose.Dock = DockStyle.Right
            m_lblClose.Width = 20
            m_pnlCaption.Height = 20
            m_pnlCaption.Dock = DockStyle.Top
            m_pnlCaption.Controls.Add(m_lblCaption)
            m_pnlCaption.Controls.Add(m_lblClose)
            m_imlTabs.ColorDepth = ColorDepth.Depth32Bit
            m_tabStrip.ImageList = m_imlTabs
            m_tabStrip.Alignment = TabAlignment.Bottom
            m_tabStrip.TabStop = False
            m_tabStrip.Dock = DockStyle.Bottom
            m_tabStrip.Height = 26
            m_pnlBody.Dock = DockStyle.Fill
            Controls.Add(m_pnlBody)
            Controls.Add(m_tabStrip)
            Controls.Add(m_pnlCaption)
            AddHandler m_lblClose.Click, AddressOf OnCloseClick
            AddHandler m_lblCaption.MouseUp, AddressOf OnCaptionMouseUp
            AddHandler m_tabStrip.SelectedIndexChanged, AddressOf OnTabSelected
        End Sub

        Friend Sub AddContent(ByVal c As Content)
            c.m_oWindow = Me
            c.m_bVisible = True
            c.m_oPage = New System.Windows.Forms.TabPage(c.FullTitle)
            If c.m_oImageList IsNot Nothing AndAlso c.m_iImageIndex >= 0 AndAlso c.m_iImageIndex < c.m_oImageList.Images.Count Then
                m_imlTabs.Images.Add(c.m_oImageList.Images(c.m_iImageIndex))
                c.m_oPage.ImageIndex = m_imlTabs.Images.Count - 1
            End If
            m_oContents.Add(c)
            c.Control.Dock = DockStyle.Fill
            If m_oSelected IsNot Nothing Then c.Control.Visible = False
            m_pnlBody.Controls.Add(c.Control)
            ArrangeTabs()
            If m_oSelected Is Nothing Then SelectContent(c)
        End Sub

        ''' <summary>
        ''' Shows the content in the window, hiding the one shown before.
        ''' </summary>
        Friend Sub SelectContent(ByVal c As Content)
            If m_oSelected IsNot c Then
                If m_oSelected IsNot Nothing Then m_oSelected.Control.Visible = False
                m_oSelected = c
                c.Control.Visible = True
            End If
            m_bArranging = True
            m_tabStrip.SelectedTab = c.m_oPage
            m_bArranging = False
            RefreshCaption()
        End Sub

        Friend Sub HideContent(ByVal c As Content)
            c.m_bVisible = False
            c.Control.Visible = False
            If m_oSelected Is c Then
                m_oSelected = Nothing
                For Each oOther As Content In m_oContents
                    If oOther.m_bVisible Then
                        SelectContent(oOther)
                        Exit For
                    End If
                Next
            End If
            ArrangeTabs()
            If m_oSelected Is Nothing Then SetShown(False)
        End Sub

        Friend Sub ShowContent(ByVal c As Content)
            c.m_bVisible = True
            ArrangeTabs()
            SetShown(True)
            If m_oSelected Is Nothing Then SelectContent(c)
        End Sub

        Friend Sub RefreshCaption()
            If m_oSelected Is Nothing Then Return
            m_lblCaption.Text = m_oSelected.FullTitle
            m_pnlCaption.Visible = m_oSelected.CaptionBar
            m_lblClose.Visible = m_oSelected.CloseButton
        End Sub

        Private Sub SetShown(ByVal value As Boolean)
            Visible = value
            If m_oSplitter IsNot Nothing Then m_oSplitter.Visible = value
        End Sub

        ''' <summary>
        ''' Puts a tab on the strip for each shown content, in the order the contents came.
        ''' </summary>
        Private Sub ArrangeTabs()
            m_bArranging = True
            m_tabStrip.TabPages.Clear()
            For Each c As Content In m_oContents
                If c.m_bVisible Then m_tabStrip.TabPages.Add(c.m_oPage)
            Next
            If m_oSelected IsNot Nothing Then m_tabStrip.SelectedTab = m_oSelected.m_oPage
            m_bArranging = False
        End Sub

        Private Sub OnTabSelected(ByVal sender As Object, ByVal e As EventArgs)
            If m_bArranging OrElse m_tabStrip.SelectedTab Is Nothing Then Return
            For Each c As Content In m_oContents
                If c.m_oPage Is m_tabStrip.SelectedTab Then
                    SelectContent(c)
                    Exit For
                End If
            Next
        End Sub

        Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)
            If m_oSelected IsNot Nothing Then m_oManager.HideContent(m_oSelected)
        End Sub

        Private Sub OnCaptionMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Right Then m_oManager.ShowContextMenu(m_lblCaption, e.Location)
        End Sub
    End Class

    ''' <summary>
    ''' Places docking windows on a form, between the control that fills the form (InnerControl)
    ''' and the controls docked at its edges (OuterControl among them), which keep the outside.
    ''' </summary>
    Public Class DockingManager
        Private ReadOnly m_oContainer As ContainerControl
        Private ReadOnly m_eStyle As VisualStyle
        Private ReadOnly m_oContents As New ContentCollection
        Private m_oInnerControl As System.Windows.Forms.Control
        Private m_oOuterControl As System.Windows.Forms.Control

        Public Event ContentHidden(ByVal c As Content, ByVal cea As EventArgs)
        Public Event ContextMenu(ByVal pm As PopupMenu, ByVal cea As CancelEventArgs)

        Public Sub New(ByVal container As ContainerControl, ByVal vs As VisualStyle)
            m_oContainer = container
            m_eStyle = vs
        End Sub

        Public ReadOnly Property Contents() As ContentCollection
            Get
                Return m_oContents
            End Get
        End Property

        Public Property InnerControl() As System.Windows.Forms.Control
            Get
                Return m_oInnerControl
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                m_oInnerControl = value
            End Set
        End Property

        Public Property OuterControl() As System.Windows.Forms.Control
            Get
                Return m_oOuterControl
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                m_oOuterControl = value
            End Set
        End Property

        ''' <summary>
        ''' Docks a new window holding the content at the form's left, with a splitter to size it.
        ''' The inner control goes to the front of the form's z-order and the window and splitter
        ''' just behind it, so they are laid out after every control docked at the form's edges and
        ''' before the inner control fills what is left.
        ''' </summary>
        Public Function AddContentWithState(ByVal c As Content, ByVal newState As State) As WindowContent
            Dim oWindow As New WindowContentTabbed(Me)
            oWindow.Dock = DockStyle.Left
            oWindow.Width = c.DisplaySize.Width
            oWindow.m_oSplitter = New Splitter
            oWindow.m_oSplitter.Dock = DockStyle.Left
            m_oContainer.Controls.Add(oWindow)
            m_oContainer.Controls.Add(oWindow.m_oSplitter)
            m_oContainer.Controls.SetChildIndex(oWindow, 0)
            m_oContainer.Controls.SetChildIndex(oWindow.m_oSplitter, 0)
            If m_oInnerControl IsNot Nothing AndAlso m_oInnerControl.Parent Is m_oContainer Then
                m_oContainer.Controls.SetChildIndex(m_oInnerControl, 0)
            End If
            oWindow.AddContent(c)
            Return oWindow
        End Function

        Public Sub AddContentToWindowContent(ByVal c As Content, ByVal wc As WindowContent)
            CType(wc, WindowContentTabbed).AddContent(c)
        End Sub

        Public Sub HideAllContents()
            For iIndex As Integer = 0 To m_oContents.Count - 1
                HideContent(m_oContents(iIndex))
            Next
        End Sub

        Public Sub ShowAllContents()
            For iIndex As Integer = 0 To m_oContents.Count - 1
                ShowContent(m_oContents(iIndex))
            Next
        End Sub

        Friend Sub HideContent(ByVal c As Content)
            If c.m_oWindow Is Nothing OrElse Not c.m_bVisible Then Return
            c.m_oWindow.HideContent(c)
            RaiseEvent ContentHidden(c, EventArgs.Empty)
        End Sub

        Friend Sub ShowContent(ByVal c As Content)
            If c.m_oWindow Is Nothing OrElse c.m_bVisible Then Return
            c.m_oWindow.ShowContent(c)
        End Sub

        ''' <summary>
        ''' Offers a menu that shows or hides each content; the ContextMenu event may cancel it.
        ''' </summary>
        Friend Sub ShowContextMenu(ByVal control As System.Windows.Forms.Control, ByVal pt As Point)
            Dim pm As New PopupMenu
            For iIndex As Integer = 0 To m_oContents.Count - 1
                Dim c As Content = m_oContents(iIndex)
                If c.m_oWindow Is Nothing Then Continue For
                Dim oItem As New MenuItem(c.FullTitle.Trim())
                oItem.Checked = c.m_bVisible
                AddHandler oItem.Click, Sub(sender As Object, e As EventArgs)
                                            If c.m_bVisible Then HideContent(c) Else ShowContent(c)
                                        End Sub
                pm.MenuItems.Add(oItem)
            Next
            Dim cea As New CancelEventArgs
            RaiseEvent ContextMenu(pm, cea)
            If Not cea.Cancel Then pm.Show(control, pt)
        End Sub
    End Class

End Namespace
