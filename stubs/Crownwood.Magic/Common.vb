' Stand-in for the Crownwood Magic library (third-party Windows Forms tab and docking controls,
' not to be had here): Crownwood.Magic.Common.VisualStyle, with the one style that the program
' names.

Namespace Crownwood.Magic.Common

    ''' <summary>
    ''' The drawing style of the tab control and the docking windows. Under this stand-in every
    ''' control draws as a plain Windows Forms control.
    ''' </summary>
    Public Enum VisualStyle
        IDE
    End Enum

End Namespace
