' Stand-in for the vbAccelerator icon combo box (a third-party Windows Forms control that draws an
' icon beside each item, not to be had here; the files also import its assembly's name,
' acclIconComboBox): vbAccelerator.Components.Controls.IconComboBox and IconComboItem, with the
' members that the program calls, built on the Windows Forms combo box.

Imports System.Drawing
Imports System.Windows.Forms

Namespace vbAccelerator.Components.Controls

    ''' <summary>
    ''' An item of an IconComboBox: its text, the index of its icon in the box's ImageList (-1 for
    ''' none) and its indentation in levels, which the drop-down list shows.
    ''' </summary>
    Public Class IconComboItem
        Implements IDisposable

        Private m_sText As String = ""
        Private m_iIcon As Integer = -1
        Private m_iIndentation As Integer = 0

        Public Property Text() As String
            Get
                Return m_sText
            End Get
            Set(ByVal value As String)
                m_sText = value
            End Set
        End Property

        Public Property Icon() As Integer
            Get
                Return m_iIcon
            End Get
            Set(ByVal value As Integer)
                m_iIcon = value
            End Set
        End Property

        Public Property Indentation() As Integer
            Get
                Return m_iIndentation
            End Get
            Set(ByVal value As Integer)
                m_iIndentation = value
            End Set
        End Property

        ''' <summary>
        ''' The combo box shows, finds and matches an item by this text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_sText
        End Function

        ''' <summary>
        ''' The item holds nothing to free; it stays usable in its box.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' A combo box that draws each item with the icon that the item names in ImageList, indented
    ''' by the item's level in the drop-down list. Handlers of DrawItem are called after it.
    ''' </summary>
    Public Class IconComboBox
        Inherits ComboBox

        Private Const INDENT_WIDTH As Integer = 10

        Private m_oImageList As ImageList
        Private m_bTextBoxIcon As Boolean = True
        Private m_bAutoComplete As Boolean = False

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            ItemHeight = Math.Max(Font.Height, 16) + 2
        End Sub

        Public Property ImageList() As ImageList
            Get
                Return m_oImageList
            End Get
            Set(ByVal value As ImageList)
                m_oImageList = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Whether the selected item's icon shows in the box itself as well as in the list. The
        ''' box of an editable (DropDown) combo is a text box and shows the text alone.
        ''' </summary>
        Public Property TextBoxIcon() As Boolean
            Get
                Return m_bTextBoxIcon
            End Get
            Set(ByVal value As Boolean)
                m_bTextBoxIcon = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Whether typed text is to be completed from the items' texts. The setting is kept but
        ''' not acted on: Mono's own completion, the one at hand, swallows the key events (Enter,
        ''' Down) that the owner's handlers act on.
        ''' </summary>
        Public Property AutoComplete() As Boolean
            Get
                Return m_bAutoComplete
            End Get
            Set(ByVal value As Boolean)
                m_bAutoComplete = value
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                Dim oItem As Object = Items(e.Index)
                Dim oIconItem As IconComboItem = TryCast(oItem, IconComboItem)
                Dim bInBox As Boolean = (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit
                Dim x As Integer = e.Bounds.Left + 2
                If oIconItem IsNot Nothing AndAlso Not bInBox Then x += oIconItem.Indentation * INDENT_WIDTH
                If m_oImageList IsNot Nothing AndAlso Not (bInBox AndAlso Not m_bTextBoxIcon) Then
                    If oIconItem IsNot Nothing AndAlso oIconItem.Icon >= 0 AndAlso oIconItem.Icon < m_oImageList.Images.Count Then
                        m_oImageList.Draw(e.Graphics, x, e.Bounds.Top + (e.Bounds.Height - m_oImageList.ImageSize.Height) \ 2, oIconItem.Icon)
                    End If
                    x += m_oImageList.ImageSize.Width + 3
                End If
                TextRenderer.DrawText(e.Graphics, GetItemText(oItem), e.Font, New Rectangle(x, e.Bounds.Top, Math.Max(e.Bounds.Right - x, 0), e.Bounds.Height), _
                                      e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

End Namespace
