' Stand-in for the Crownwood Magic library (third-party Windows Forms tab and docking controls,
' not to be had here): Crownwood.Magic.Controls.TabControl and TabPage, built on the Windows Forms
' tab control, with the members and events that the program calls.

Imports System.Drawing
Imports System.Windows.Forms
Imports Crownwood.Magic.Common

Namespace Crownwood.Magic.Controls

    ''' <summary>
    ''' A tab page whose caption is its Title.
    ''' </summary>
    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        Public Sub New(ByVal title As String)
            MyBase.New(title)
        End Sub

        Public Property Title() As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Friend m_bDisposeOnRemove As Boolean

        ''' <summary>
        ''' The library's page stays a page of its tab control (and its selected page) when it is
        ''' disposed, until TabPages.Remove takes it out; this page is disposed then.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso TypeOf Parent Is TabControl AndAlso Not m_bDisposeOnRemove Then
                m_bDisposeOnRemove = True
                Return
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' True while this page is the selected page of its tab control; setting True selects it.
        ''' </summary>
        Public Property Selected() As Boolean
            Get
                Dim oOwner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                Return oOwner IsNot Nothing AndAlso oOwner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                Dim oOwner As System.Windows.Forms.TabControl = TryCast(Parent, System.Windows.Forms.TabControl)
                If value AndAlso oOwner IsNot Nothing Then oOwner.SelectedTab = Me
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The pages of a TabControl, typed as TabPage.
    ''' </summary>
    Public Class TabPageCollection
        Private ReadOnly m_oOwner As TabControl
        Private ReadOnly m_oPages As System.Windows.Forms.TabControl.TabPageCollection

        Friend Sub New(ByVal owner As TabControl, ByVal pages As System.Windows.Forms.TabControl.TabPageCollection)
            m_oOwner = owner
            m_oPages = pages
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As TabPage
            Get
                Return CType(m_oPages(index), TabPage)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_oPages.Count
            End Get
        End Property

        ''' <summary>
        ''' The library's tab control holds its two scroll arrows and its close button as its
        ''' first three child controls, so the pages it is given take the tab indices from 3 on,
        ''' the first page 3; callers read that.
        ''' </summary>
        Public Function Add(ByVal value As TabPage) As TabPage
            Dim iTabIndex As Integer = 3
            For Each oPage As System.Windows.Forms.TabPage In m_oPages
                iTabIndex = Math.Max(iTabIndex, oPage.TabIndex + 1)
            Next
            value.TabIndex = iTabIndex
            m_oPages.Add(value)
            m_oOwner.CheckSelection()
            Return value
        End Function

        ''' <summary>
        ''' A page that holds the active control of the form (or of a container around the tab
        ''' control) hands it to the tab control first: Mono's tab control, when it moves the
        ''' active control out of a page being removed, reads its selected page at an index that
        ''' the removal has already taken away, and throws.
        ''' </summary>
        Public Sub Remove(ByVal value As TabPage)
            Dim oParent As Control = m_oOwner.Parent
            Do While oParent IsNot Nothing
                Dim oContainer As ContainerControl = TryCast(oParent, ContainerControl)
                If oContainer IsNot Nothing AndAlso oContainer.ActiveControl IsNot Nothing AndAlso value.Contains(oContainer.ActiveControl) Then
                    oContainer.ActiveControl = m_oOwner
                End If
                oParent = oParent.Parent
            Loop
            m_oPages.Remove(value)
            m_oOwner.CheckSelection()
            If value.m_bDisposeOnRemove Then value.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' A tab control with a close cross on the selected tab (while ShowClose is True): pressing
    ''' it raises ClosePressed, and the owner closes the selected page. SelectionChanged is raised
    ''' whenever another page, or none, becomes the selected one.
    ''' </summary>
    Public Class TabControl
        Inherits System.Windows.Forms.TabControl

        Public Enum VisualAppearance
            MultiDocument
        End Enum

        Private Const CLOSE_SIZE As Integer = 10

        Private ReadOnly m_oTabPages As Crownwood.Magic.Controls.TabPageCollection
        Private m_eAppearance As VisualAppearance = VisualAppearance.MultiDocument
        Private m_eStyle As VisualStyle = VisualStyle.IDE
        Private m_bIDEPixelBorder As Boolean = True
        Private m_bShowClose As Boolean = True
        Private m_oReportedTab As System.Windows.Forms.TabPage
        Private m_bClosePressed As Boolean

        Public Event ClosePressed As EventHandler
        Public Event SelectionChanged As EventHandler

        Public Sub New()
            m_oTabPages = New Crownwood.Magic.Controls.TabPageCollection(Me, MyBase.TabPages)
            DrawMode = TabDrawMode.OwnerDrawFixed
            ' Room for the close cross at the right of each caption.
            Padding = New Point(CLOSE_SIZE + 6, 3)
        End Sub

        Public Shadows ReadOnly Property TabPages() As Crownwood.Magic.Controls.TabPageCollection
            Get
                Return m_oTabPages
            End Get
        End Property

        Public Shadows Property SelectedTab() As TabPage
            Get
                Return CType(MyBase.SelectedTab, TabPage)
            End Get
            Set(ByVal value As TabPage)
                MyBase.SelectedTab = value
            End Set
        End Property

        Public Shadows Property Appearance() As VisualAppearance
            Get
                Return m_eAppearance
            End Get
            Set(ByVal value As VisualAppearance)
                m_eAppearance = value
            End Set
        End Property

        Public Property Style() As VisualStyle
            Get
                Return m_eStyle
            End Get
            Set(ByVal value As VisualStyle)
                m_eStyle = value
            End Set
        End Property

        Public Property IDEPixelBorder() As Boolean
            Get
                Return m_bIDEPixelBorder
            End Get
            Set(ByVal value As Boolean)
                m_bIDEPixelBorder = value
            End Set
        End Property

        Public Property ShowClose() As Boolean
            Get
                Return m_bShowClose
            End Get
            Set(ByVal value As Boolean)
                m_bShowClose = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Raises SelectionChanged when the selected page is not the one last reported. Adding
        ''' and removing pages call it too, since the base control does not always report those.
        ''' </summary>
        Friend Sub CheckSelection()
            If MyBase.SelectedTab Is m_oReportedTab Then Return
            m_oReportedTab = MyBase.SelectedTab
            Invalidate()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            CheckSelection()
        End Sub

        Private Function GetCloseBounds(ByVal index As Integer) As Rectangle
            Dim rcTab As Rectangle = GetTabRect(index)
            Return New Rectangle(rcTab.Right - CLOSE_SIZE - 5, rcTab.Top + (rcTab.Height - CLOSE_SIZE) \ 2, CLOSE_SIZE, CLOSE_SIZE)
        End Function

        Private Function IsOnClose(ByVal pt As Point) As Boolean
            Return m_bShowClose AndAlso SelectedIndex >= 0 AndAlso GetCloseBounds(SelectedIndex).Contains(pt)
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            Dim rcText As Rectangle = e.Bounds
            rcText.Inflate(-3, 0)
            TextRenderer.DrawText(e.Graphics, MyBase.TabPages(e.Index).Text, Font, rcText, SystemColors.ControlText, _
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            If m_bShowClose AndAlso e.Index = SelectedIndex Then
                Dim rc As Rectangle = GetCloseBounds(e.Index)
                Using oPen As New Pen(SystemColors.ControlText, 2)
                    e.Graphics.DrawLine(oPen, rc.Left + 2, rc.Top + 2, rc.Right - 2, rc.Bottom - 2)
                    e.Graphics.DrawLine(oPen, rc.Left + 2, rc.Bottom - 2, rc.Right - 2, rc.Top + 2)
                End Using
            End If
            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>
        ''' A press counts only where the cross already stood, that is on the page selected before
        ''' the press.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            m_bClosePressed = e.Button = MouseButtons.Left AndAlso IsOnClose(e.Location)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If m_bClosePressed AndAlso IsOnClose(e.Location) Then
                m_bClosePressed = False
                RaiseEvent ClosePressed(Me, EventArgs.Empty)
            End If
            m_bClosePressed = False
        End Sub
    End Class

End Namespace
