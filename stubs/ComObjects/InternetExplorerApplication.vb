' Stand-in for the COM object "InternetExplorer.Application" (the Windows web browser's automation
' object, not to be had here), which the program makes with CreateObject to open its error report
' page, a page that posts the report to the maker's site as it loads: the members that it calls.
' Mono's CreateObject finds this class by its ProgId among the assemblies beside the program. It
' opens nothing and sends nothing: there is no such browser here.

Imports System.Runtime.InteropServices

Namespace InternetExplorer

    <ProgId("InternetExplorer.Application")> _
    Public Class Application

        ''' <summary>
        ''' Takes the address of the page to open; no page is opened.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String)
        End Sub

        ''' <summary>
        ''' Whether a page is still loading: never, since none is opened.
        ''' </summary>
        Public ReadOnly Property Busy() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

End Namespace
