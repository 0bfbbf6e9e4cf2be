' Stand-in for the Crownwood Magic library (third-party Windows Forms tab and docking controls,
' not to be had here): Crownwood.Magic.Menus.PopupMenu, the menu that the docking manager offers
' on a docking window's caption, built on the Windows Forms context menu.

Imports System.Windows.Forms

Namespace Crownwood.Magic.Menus

    Public Class PopupMenu
        Inherits ContextMenu
    End Class

End Namespace
