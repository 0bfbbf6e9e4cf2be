' Stand-in for the Ras library (a wrapper of Windows dial-up networking, not to be had here; the
' program also looks for Ras.dll beside its exe): RasConnection, RasEntry,
' RasConnectionEnumerator, RASCONNSTATE and RasDialNotify1EventArgs, with the members that the
' program calls. This machine has no dial-up networking: there are no phone-book entries and no
' connections, and dialling fails as it does where the entry is not set up.

Namespace Ras

    ''' <summary>
    ''' The states of a dial-up connection that the program and this stand-in name.
    ''' </summary>
    Public Enum RASCONNSTATE
        RASCS_OpenPort = 0
        RASCS_Connected = &H2000
    End Enum

    ''' <summary>
    ''' A phone-book entry.
    ''' </summary>
    Public Class RasEntry

        Public Shared Function GetEntrys() As RasEntry()
            Return New RasEntry() {}
        End Function

        Public Shared Function GetEntryNames() As String()
            Return New String() {}
        End Function

    End Class

    Public Class RasConnectionEnumerator

        ''' <summary>
        ''' The active dial-up connections: none. The array is empty, not Nothing.
        ''' </summary>
        Public Shared Function GetConnections() As RasConnection()
            Return New RasConnection() {}
        End Function

    End Class

    ''' <summary>
    ''' What a dial reports as it goes: the state reached, the message and the error code (0 for
    ''' none).
    ''' </summary>
    Public Class RasDialNotify1EventArgs
        Inherits EventArgs

        Private ReadOnly m_eConnectionState As RASCONNSTATE
        Private ReadOnly m_sMessage As String
        Private ReadOnly m_uError As UInteger

        Public Sub New(ByVal connectionState As RASCONNSTATE, ByVal message As String, ByVal [error] As UInteger)
            m_eConnectionState = connectionState
            m_sMessage = message
            m_uError = [error]
        End Sub

        Public ReadOnly Property ConnectionState() As RASCONNSTATE
            Get
                Return m_eConnectionState
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get
                Return m_sMessage
            End Get
        End Property

        Public ReadOnly Property [Error]() As UInteger
            Get
                Return m_uError
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A dial-up connection to the phone-book entry EntryName.
    ''' </summary>
    Public Class RasConnection

        ''' <summary>
        ''' Windows' error for a phone-book entry that is not there.
        ''' </summary>
        Private Const ERROR_CANNOT_FIND_PHONEBOOK_ENTRY As UInteger = 623

        Private m_sEntryName As String
        Private m_sPhonebook As String

        Public Event DialNotify1 As EventHandler(Of RasDialNotify1EventArgs)

        Public Property EntryName() As String
            Get
                Return m_sEntryName
            End Get
            Set(ByVal value As String)
                m_sEntryName = value
            End Set
        End Property

        Public Property Phonebook() As String
            Get
                Return m_sPhonebook
            End Get
            Set(ByVal value As String)
                m_sPhonebook = value
            End Set
        End Property

        ''' <summary>
        ''' Dials the entry. No entry exists here, so the dial fails at once, and DialNotify1
        ''' reports the failure before Dial returns.
        ''' </summary>
        Public Sub Dial()
            RaiseEvent DialNotify1(Me, New RasDialNotify1EventArgs(RASCONNSTATE.RASCS_OpenPort, _
                "The system could not find the phone book entry for this connection.", ERROR_CANNOT_FIND_PHONEBOOK_ENTRY))
        End Sub

        ''' <summary>
        ''' Hangs up the connection; with none made, there is nothing to end.
        ''' </summary>
        Public Sub HandUp()
        End Sub

        ''' <summary>
        ''' Ends the setting up of the component; nothing is left to do.
        ''' </summary>
        Public Sub EndInit()
        End Sub

    End Class

End Namespace
