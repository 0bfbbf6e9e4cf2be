Namespace AutoFTPManager
''' <summary>
''' Notice dialog that sizes itself to one fixed message, chosen by message ID, and saves the user's
''' "show again" choice on OK. The message catalogue (cAFM_Msg_Manager) shows its texts in it too,
''' with OK or Yes/No buttons and an icon.
''' </summary>
Public Class frmAutoSizeMessage
    Inherits System.Windows.Forms.Form
    Private m_iMessageID As AFMCustomMessages
    Private m_sCaption As String
    Private m_bCatalogueMessage As Boolean
    Public Sub New(ByVal iMessageID As AFMCustomMessages, ByRef oWin32Window As System.Windows.Forms.IWin32Window)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Owner = oWin32Window
        ' The ID must be set before the caption is looked up. The caption must be set before
        ' resizing, because Resize_messageBox measures it.
        m_iMessageID = iMessageID
        m_sCaption = GetMessageForMessageID()
        Resize_messageBox()
    End Sub
    ''' <summary>
    ''' A text of the message catalogue. The buttons close the form with their DialogResult; a
    ''' Yes/No message has no close box, so the answer is Yes or No. Nothing is saved.
    ''' </summary>
    Public Sub New(ByVal sText As String, ByVal eButtons As MessageBoxButtons, ByVal eIcon As MessageBoxIcon)
        MyBase.New()
        InitializeComponent()
        m_bCatalogueMessage = True
        m_sCaption = sText
        Resize_messageBox()
        Select Case eIcon
            Case MessageBoxIcon.Question
                picIcon.Image = SystemIcons.Question.ToBitmap()
            Case MessageBoxIcon.Warning
                picIcon.Image = SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Error
                picIcon.Image = SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Information
                picIcon.Image = SystemIcons.Information.ToBitmap()
        End Select
        If Not picIcon.Image Is Nothing Then
            picIcon.Visible = True
            Me.Width = Me.Width + picIcon.Width + 8
            lblResizeTest.Left = picIcon.Right + 8
            If lblResizeTest.Height < picIcon.Height Then
                Me.Height = Me.Height + picIcon.Height - lblResizeTest.Height
            End If
        End If
        If eButtons = MessageBoxButtons.YesNo Then
            btnOk.Visible = False
            btnYes.Visible = True
            btnNo.Visible = True
            AcceptButton = btnYes
            ControlBox = False
        Else
            btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
            AcceptButton = btnOk
            CancelButton = btnOk
        End If
    End Sub
    Public Function Resize_messageBox()
        Dim l_font_Size As Single
        Dim l_int_No_of_Lines As Integer
        Dim l_int_Max_Char_length_per_Line As Integer
        Dim l_int_count As Integer
        Dim l_image As Image
        Dim l_graphic As System.Drawing.Graphics
        Dim l_SizeF As SizeF
        Dim l_CharSizeF As SizeF
        Dim l_int_lblwidth, l_int_lblheight As Integer
        Dim l_ArrayOfRows() As String
        l_font_Size = MyBase.Font.Size
        '-------------------------------calculating width and height -----------------------------------------------------------
        l_int_lblwidth = CInt(l_font_Size)
        ' This splits on CR only, so with vbCrLf each later row starts with the LF, and that LF
        ' counts toward the row length.
        l_ArrayOfRows = m_sCaption.Split(New Char() {Chr(13)})
        If l_ArrayOfRows Is Nothing Then
            l_int_No_of_Lines = 1
        Else
            l_int_No_of_Lines = l_ArrayOfRows.Length
        End If
        If l_ArrayOfRows Is Nothing Then
            l_int_Max_Char_length_per_Line = m_sCaption.Length
        Else
            l_int_Max_Char_length_per_Line = 0
            For l_int_count = LBound(l_ArrayOfRows) To UBound(l_ArrayOfRows)
                If l_int_Max_Char_length_per_Line < l_ArrayOfRows(l_int_count).Length Then
                    l_int_Max_Char_length_per_Line = l_ArrayOfRows(l_int_count).Length
                End If
            Next
        End If
        l_image = picHidden.Image
        ' Text is measured on a Graphics made from the hidden picture's image, so picHidden must
        ' keep an image.
        l_graphic = Graphics.FromImage(l_image)
        l_SizeF = l_graphic.MeasureString(m_sCaption, lblResizeTest.Font)
        l_graphic.Dispose()
        ' The measured width is that of the widest row, so the average width of one character is
        ' taken over the longest row. The caption must not be empty.
        l_CharSizeF.Width = l_SizeF.Width / l_int_Max_Char_length_per_Line
        If l_int_No_of_Lines > 0 Then
            l_CharSizeF.Height = l_SizeF.Height / l_int_No_of_Lines
        Else
            l_CharSizeF.Height = l_SizeF.Height
        End If
        lblResizeTest.Height = CInt(l_CharSizeF.Height * l_int_No_of_Lines)
        ' For example, 6 px per character and a longest row of 40 characters give 6 * 40 + 50 =
        ' 290 px.
        lblResizeTest.Width = CInt(l_CharSizeF.Width * l_int_Max_Char_length_per_Line + (50))
        Me.Height = CInt(lblResizeTest.Height + btnOk.Height + (4 * l_CharSizeF.Height))
        ' The form only grows wider here. It never shrinks below its designer width.
        If lblResizeTest.Width + (4 * l_CharSizeF.Width) > Me.Width Then
            Me.Width = CInt(lblResizeTest.Width + (4 * l_CharSizeF.Width))
        End If
        '-----------------------------------------------------------------------------------------------------------------
        lblResizeTest.Text = m_sCaption
    End Function
    ''' <summary>
    ''' Returns the file's lines, each ending in LF. If the dialog is cancelled, the file is empty
    ''' or reading fails, it returns "Form Resize code".
    ''' </summary>
    Private Function ReadFromFile() As String

        Dim l_sr As IO.StreamReader
        Dim l_str_Code As String
        Dim l_FileDialogControl As New OpenFileDialog

        Try
            l_FileDialogControl.Filter = "Text Files (*.txt)|*.txt| All Files (*.*)|*.*"
            l_FileDialogControl.ShowDialog(Me)

            Dim l_strfilename As String
            l_strfilename = l_FileDialogControl.FileName()
            If l_strfilename <> vbNullString Then

                l_sr = New IO.StreamReader(l_strfilename)
                Do While l_sr.Peek() > -1
                    l_str_Code = l_str_Code + l_sr.ReadLine() + vbLf
                Loop
                l_sr.Close()
            End If


            If l_str_Code = vbNullString Then
                ReadFromFile = "Form Resize code"
                Exit Function
            Else : ReadFromFile = l_str_Code
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            If Not l_sr Is Nothing Then l_sr.Close()
            ReadFromFile = "Form Resize code"
            Exit Function

        End Try

    End Function

    Private Sub RestoreFormDefaultSize()
        ''resize the form to original
        Size = New System.Drawing.Size(265, 113)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Not m_bCatalogueMessage Then
            RegSaveCustomMsgSettings(m_iMessageID, chkShowAgain.Checked)
        End If
        Me.Close()
    End Sub

    Private Function GetRegStringForMessageID() As String
        Select Case m_iMessageID
            Case AFMCustomMessages.USE_MDTM_FOR_SYNCH_TIME_RULE
                GetRegStringForMessageID = m_iMessageID.ToString().Trim
        End Select
    End Function

    Private Function GetMessageForMessageID() As String
        Select Case m_iMessageID
            Case AFMCustomMessages.USE_MDTM_FOR_SYNCH_TIME_RULE
                ' The trailing vbCrLf and spaces make a second row, which adds one line of height
                ' below the text.
                GetMessageForMessageID = "It is recommended that you enable the option- Use Time Zone Difference for better synchronization." & vbCrLf & "                                                "
            Case AFMCustomMessages.AFMMSGTimeSelectCommand, AFMCustomMessages.Remote_file_times_are_probably_shifted_by_different_hours
                GetMessageForMessageID = "The rules for newer files compare the times of local and remote files." & vbCrLf & _
                    "Remote file times are probably shifted by some hours, for example when the server" & vbCrLf & _
                    "is in another time zone. Please set the time zone difference (Set Time Zone Difference...)" & vbCrLf & _
                    "so that the right files are transferred."
        End Select
    End Function

    Public Function ShouldShowMessage() As Boolean
        '' Right now there is no message for Registered version. It means when 
        '' the user upgrades to registered version again the information 
        '' message should display. So always return true
        ShouldShowMessage = True
    End Function
    ''' <summary>
    ''' MyBase.OnLoad is not called, so the Load event is never raised for this form.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
