' Shows the program's message dialogs and hands their answers back as Visual Basic MsgBoxResult
' values rather than WinForms DialogResult values. Each Function passes its ID, any strings and
' the owner window to cAFM_Msg_Manager, then translates the returned DialogResult through a Select
' Case that names each member it maps. The one Sub takes IDs from AFMCustomMessages instead,
' builds a frmAutoSizeMessage and lets that form decide whether to appear. The module holds no
' state, so the helpers can be called in any order.
Namespace AutoFTPManager.AFMMessages
Public Module modAFMMessages
    ''' <summary>
    ''' IDs passed to frmAutoSizeMessage through ShowCustomMsgBox rather than to the message
    ''' manager.
    ''' </summary>
    Public Enum AFMCustomMessages
        ''' <summary>
        ''' The values are set explicitly, so the integer frmAutoSizeMessage receives for each name
        ''' stays fixed even if members are reordered.
        ''' </summary>
        USE_MDTM_FOR_SYNCH_TIME_RULE = 0
        AFMMSGTimeSelectCommand = 1
        Remote_file_times_are_probably_shifted_by_different_hours = 2
    End Enum


    ''' <summary>
    ''' DialogResult.None, or any value not listed, leaves the Select without a Return. The function
    ''' then yields 0, which matches no named MsgBoxResult member.
    ''' </summary>
    Function ShowMsgBox(ByVal MsgID As AFM_Message.AFM_Messages, ByRef oWin32Window As System.Windows.Forms.IWin32Window) As MsgBoxResult
        ' Each listed DialogResult becomes the MsgBoxResult member of the same name; for example,
        ' a Yes answer arrives as DialogResult.Yes and leaves as MsgBoxResult.Yes. Callers that
        ' test only named MsgBoxResult members will match none of them when 0 comes back.
        Select Case AFM_Message.cAFM_Msg_Manager.ShowMsg(MsgID, oWin32Window)
            Case Windows.Forms.DialogResult.Abort
                Return MsgBoxResult.Abort
            Case Windows.Forms.DialogResult.Cancel
                Return MsgBoxResult.Cancel
            Case Windows.Forms.DialogResult.No
                Return MsgBoxResult.No
            Case Windows.Forms.DialogResult.OK
                Return MsgBoxResult.Ok
            Case Windows.Forms.DialogResult.Retry
                Return MsgBoxResult.Retry
            Case Windows.Forms.DialogResult.Yes
                Return MsgBoxResult.Yes
            Case Windows.Forms.DialogResult.Ignore
                Return MsgBoxResult.Ignore
        End Select
    End Function
    ''' <summary>
    ''' Maps results as in ShowMsgBox, including returning 0 for unlisted results.
    ''' </summary>
    Function ShowMsgBoxWithOneString(ByVal MsgID As AFM_Message.AFM_Messages, ByVal FirstString As String, ByRef oWin32Window As System.Windows.Forms.IWin32Window) As MsgBoxResult
        ' FirstString reaches the manager unchanged, and this function only translates the result.
        Select Case AFM_Message.cAFM_Msg_Manager.ShowMsgWithOneString(MsgID, FirstString, oWin32Window)
            Case Windows.Forms.DialogResult.Abort
                Return MsgBoxResult.Abort
            Case Windows.Forms.DialogResult.Cancel
                Return MsgBoxResult.Cancel
            Case Windows.Forms.DialogResult.No
                Return MsgBoxResult.No
            Case Windows.Forms.DialogResult.OK
                Return MsgBoxResult.Ok
            Case Windows.Forms.DialogResult.Retry
                Return MsgBoxResult.Retry
            Case Windows.Forms.DialogResult.Yes
                Return MsgBoxResult.Yes
            Case Windows.Forms.DialogResult.Ignore
                Return MsgBoxResult.Ignore
        End Select
    End Function
    ''' <summary>
    ''' Passes both strings to the manager in the given order and maps the result as ShowMsgBox
    ''' does, including returning 0 for any unlisted DialogResult.
    ''' </summary>
    Function ShowMsgBoxWithTwoStrings(ByVal MsgID As AFM_Message.AFM_Messages, ByVal FirstString As String, ByVal SecondString As String, ByRef oWin32Window As System.Windows.Forms.IWin32Window) As MsgBoxResult
        Select Case AFM_Message.cAFM_Msg_Manager.ShowMsgWithTwoStrings(MsgID, FirstString, SecondString, oWin32Window)
            Case Windows.Forms.DialogResult.Abort
                Return MsgBoxResult.Abort
            Case Windows.Forms.DialogResult.Cancel
                Return MsgBoxResult.Cancel
            Case Windows.Forms.DialogResult.No
                Return MsgBoxResult.No
            Case Windows.Forms.DialogResult.OK
                Return MsgBoxResult.Ok
            Case Windows.Forms.DialogResult.Retry
                Return MsgBoxResult.Retry
            Case Windows.Forms.DialogResult.Yes
                Return MsgBoxResult.Yes
            Case Windows.Forms.DialogResult.Ignore
                Return MsgBoxResult.Ignore
        End Select
    End Function

    ''' <summary>
    ''' This gives the caller no result, unlike the other helpers here.
    ''' </summary>
    Sub ShowCustomMsgBox(ByVal MsgID As AFMCustomMessages, ByRef oWin32Window As System.Windows.Forms.IWin32Window)
        ' A form shown with ShowDialog is not disposed when it closes. Using releases it when the
        ' block ends, whether the dialog was shown, skipped or threw.
        Using frm As New frmAutoSizeMessage(MsgID, oWin32Window)

        ' The form itself decides whether this message is shown. When it declines, the call
        ' returns without showing anything.
        If frm.ShouldShowMessage() Then
            ' The DialogResult from ShowDialog is discarded, so the user's choice on this form has
            ' no effect on the caller.
            frm.ShowDialog(oWin32Window)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' This uses the same message manager call as ShowMsgBoxWithOneString, not frmAutoSizeMessage,
    ''' so both return the same results.
    ''' </summary>
    Function ShowCustomMsgBoxWithOneString(ByVal MsgID As AFM_Message.AFM_Messages, ByVal FirstString As String, ByRef oWin32Window As System.Windows.Forms.IWin32Window) As MsgBoxResult
        ' MsgID is typed as AFM_Messages, so an AFMCustomMessages value cannot be passed here. A
        ' None result, or any value not listed below, returns 0.
        Select Case AFM_Message.cAFM_Msg_Manager.ShowMsgWithOneString(MsgID, FirstString, oWin32Window)
            Case Windows.Forms.DialogResult.Abort
                Return MsgBoxResult.Abort
            Case Windows.Forms.DialogResult.Cancel
                Return MsgBoxResult.Cancel
            Case Windows.Forms.DialogResult.No
                Return MsgBoxResult.No
            Case Windows.Forms.DialogResult.OK
                Return MsgBoxResult.Ok
            Case Windows.Forms.DialogResult.Retry
                Return MsgBoxResult.Retry
            Case Windows.Forms.DialogResult.Yes
                Return MsgBoxResult.Yes
            Case Windows.Forms.DialogResult.Ignore
                Return MsgBoxResult.Ignore
        End Select
    End Function
    ''' <summary>
    ''' This uses the same message manager call as ShowMsgBoxWithTwoStrings, not frmAutoSizeMessage.
    ''' </summary>
    Function ShowCustomMsgBoxWithTwoStrings(ByVal MsgID As AFM_Message.AFM_Messages, ByVal FirstString As String, ByVal SecondString As String, ByRef oWin32Window As System.Windows.Forms.IWin32Window) As MsgBoxResult
        ' Unlisted results fall out of the Select with no Return and yield 0, the same as in
        ' ShowMsgBoxWithTwoStrings.
        Select Case AFM_Message.cAFM_Msg_Manager.ShowMsgWithTwoStrings(MsgID, FirstString, SecondString, oWin32Window)
            Case Windows.Forms.DialogResult.Abort
                Return MsgBoxResult.Abort
            Case Windows.Forms.DialogResult.Cancel
                Return MsgBoxResult.Cancel
            Case Windows.Forms.DialogResult.No
                Return MsgBoxResult.No
            Case Windows.Forms.DialogResult.OK
                Return MsgBoxResult.Ok
            Case Windows.Forms.DialogResult.Retry
                Return MsgBoxResult.Retry
            Case Windows.Forms.DialogResult.Yes
                Return MsgBoxResult.Yes
            Case Windows.Forms.DialogResult.Ignore
                Return MsgBoxResult.Ignore
        End Select
    End Function

End Module
End Namespace
