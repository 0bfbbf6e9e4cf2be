Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace AutoFTPManager.CP.Windows.Forms
    ''' <summary>
    ''' This event args class is used by applications that use common dialogs to provide
    ''' a custom  Site object.  The SiteUnknown property returns the IUnknown interface for
    ''' the Site object.
    ''' </summary>
    Public Class IUnknownObtainedEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Construct a new event arg with a specified object (IUnknown ptr).
        ''' <p><em><font color="#ff0000">Note</font></em>:
        ''' This is used internally, and is unecessary in custom "Site" based applications.</p>
        ''' </summary>
        ''' <param name="siteUnknown">The pointer to the site object.</param>
        Friend Sub New(ByVal siteUnknown As Object)
            ' The object is kept exactly as passed, with no null check, so SiteUnknown can return
            ' Nothing.
            siteUnknownValue = siteUnknown
        End Sub


        ''' <summary>
        ''' Returns the pointer to the site object implemented by the application.
        ''' </summary>
        Public ReadOnly Property SiteUnknown() As Object
            Get
                ' Typed as Object, so callers cast it to the COM interface they need.
                Return siteUnknownValue
            End Get
        End Property

        ' The official designated Site object...
        Private siteUnknownValue As Object
    End Class

End Namespace
