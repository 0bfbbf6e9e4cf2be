Namespace AutoFTPManager.CP.Windows.Forms
    ''' <summary>
    ''' An object of type <see cref="ValidateFailedEventArgs"/> is passed to an event handler 
    ''' if the control validation fails for the edit box within the browse dialog.
    ''' </summary>
    Public Class ValidateFailedEventArgs

        ''' <summary>
        ''' Construct a new validate failed event args object.
        ''' </summary>
        Friend Sub New(ByVal invalidText As String)
            ' This class does not inherit EventArgs, so this calls Object's constructor.
            MyBase.New()
            invalidTextValue = invalidText
        End Sub

        ''' <summary>
        ''' The invalid text used when building this object.
        ''' </summary>
        Public ReadOnly Property InvalidText() As String
            Get
                Return invalidTextValue
            End Get
        End Property

        ''' <summary>
        ''' Determines whether or not the dialog is to be dismissed after
        ''' leaving the event handler.  The default is False, the dialog remains open.
        ''' </summary>
        Public Property DismissDialog() As Boolean
            Get
                Return dismissDialogValue
            End Get
            Set(ByVal Value As Boolean)
                ' A handler sets this to True to close the dialog once it returns. Left False, the
                ' dialog stays open so the text can be corrected.
                dismissDialogValue = Value
            End Set
        End Property


        ' The invalid text.
        Private invalidTextValue As String

        ' Should the dialog be dismissed after event handler is completed?
        Private dismissDialogValue As Boolean = False

    End Class

End Namespace
