' Runs a registration wizard whose four panels (welcome, purchase, online order and fax) are
' chosen by the RegState value held in state. Load picks the starting state and fills the
' days-left progress bar. Each navigation button then changes state and calls StateWiseDisplay,
' which is the one place that shows, positions and hides the panels and relabels the buttons. Key
' entry on the welcome, order and fax panels follows one sequence: require a non-blank name and
' key, pass them to RegisterUser, then accept them only if moduleReg.RegDoReg with RC_CHECKONLY
' returns DR_REGISTERED. The radio-button handlers enable or disable the matching name and key
' inputs.
Namespace AutoFTPManager
Public Class frmReg
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Current wizard step; read by StateWiseDisplay and both navigation handlers, and assigned
    ''' only in Load, btnback_Click and btnfinish_Click.
    ''' </summary>
    Private state As RegState

    ''' <summary>
    ''' True when opened from help; it makes Load start at Purchase, hides Back on that panel, and
    ''' skips the Hide/DoEvents step on Cancel.
    ''' </summary>
    Public bfromhlp As Boolean

    ''' <summary>
    ''' bfromhlpparam defaults to False, so New() gives the normal wizard starting at Welcome.
    ''' </summary>
    Public Sub New(Optional ByVal bfromhlpparam As Boolean = False)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        bfromhlp = bfromhlpparam
    End Sub

    Private Sub frmReg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fixed form size; every panel is placed at the same point, so they overlap in one content
        ' area.
        Me.Height = 380
        Me.Width = 516

        If bfromhlp Then
            'If called from help , we shall preset the state to purchase 
            state = RegState.Purchase
        Else
            state = RegState.Welcome
            ' Selecting rb_evaluate raises its CheckedChanged handler, which disables the key
            ' inputs and captions the button Finish, so the welcome panel opens in evaluation
            ' mode.
            Me.rb_evaluate.Select()
        End If


        'Set Proressbar properties
        Dim intLeft As Integer = CInt(fnDaysLeft())
        ' The bar measures a 30-day evaluation; with 12 days left the bar shows 12 of 30 and the
        ' label reads "You have 12 days left...". CInt turns fnDaysLeft's result into a whole
        ' number, rounding any fraction.
        Me.prgdaysleft.Maximum = 30
        Me.lbldaysleft.Text = "You have " & intLeft & " days left for your evaluation period."
        Me.prgdaysleft.Value = intLeft

        ' Must run after state is assigned above, because StateWiseDisplay reads it.
        StateWiseDisplay()

    End Sub

    Private Sub StateWiseDisplay()
        ' All panels share this point (x 176, y 0), so the one made visible occupies the area
        ' right of x 176.
        Dim p As New System.Drawing.Point
        p.X = 176
        p.Y = 0
        ' Each branch shows one panel, hides the other three and sets the button captions and
        ' Back's availability for that step.
        Select Case state
            Case RegState.Welcome
                pnlwelcome.Visible = True
                pnlwelcome.Location = p
                pnlorder.Visible = False
                pnlfax.Visible = False
                pnlpurchase.Visible = False
                btnfinish.Text = "&Finish"
                ' Welcome is the first step, so Back has nowhere to go.
                btnback.Enabled = False


                ' The caption follows the chosen option: only the purchase choice leads to another
                ' panel, so only it reads Next.
                If Me.rb_evaluate.Checked = True Then
                    btnfinish.Text = "&Finish"
                End If

                If Me.rb_wkey.Checked = True Then
                    btnfinish.Text = "&Finish"
                End If

                If Me.rb_purchase.Checked = True Then
                    btnfinish.Text = "&Next >"
                End If

            Case RegState.FAX
                pnlwelcome.Visible = False
                pnlorder.Visible = False
                pnlfax.Visible = True
                pnlfax.Location = p
                pnlpurchase.Visible = False
                btnfinish.Text = "&Next >"
                btnback.Enabled = True
                ' Back is made visible again because the help path can hide it on the Purchase
                ' panel.
                btnback.Visible = True

            Case RegState.Order
                pnlwelcome.Visible = False
                pnlorder.Visible = True
                pnlorder.Location = p
                pnlfax.Visible = False
                pnlpurchase.Visible = False
                btnfinish.Text = "&Finish"
                btnback.Enabled = True
                btnback.Visible = True

            Case RegState.Purchase
                pnlwelcome.Visible = False
                pnlorder.Visible = False
                pnlfax.Visible = False
                pnlpurchase.Visible = True
                pnlpurchase.Location = p
                btnfinish.Text = "&Next >"
                btnback.Enabled = True
                ' Opened from help, Purchase is the starting panel, so Back is hidden instead of
                ' leading to Welcome.
                If bfromhlp = True Then
                    btnback.Visible = False
                End If

        End Select
    End Sub

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        ' Order and FAX both return to Purchase, and Purchase returns to Welcome; Welcome needs no
        ' case because Back is disabled there.
        Select Case state
            Case RegState.FAX
                state = RegState.Purchase
            Case RegState.Order
                state = RegState.Purchase
            Case RegState.Purchase
                state = RegState.Welcome
        End Select
        StateWiseDisplay()
    End Sub

    Private Sub btnfinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfinish.Click
        ' Each case closes the form, advances state, or validates and registers a key; an Exit Sub
        ' on failure leaves state and the display as they were.
        Select Case state
            Case RegState.Welcome
                ' Evaluation needs no input, so the wizard simply closes.
                If Me.rb_evaluate.Checked Then
                    ' The Mistery Guest (MSFT eVC guy) says I should call Hide() here
                    '"otherwise you get a flash red MDI icon flash at the top left of the screen as
                    'the Modal Window closes. It's ugly and annoys our users. Call Application.DoEvents() too."
                    Me.Hide()
                    Application.DoEvents()

                    Me.Close()

                    Application.DoEvents()
                End If

                ' The name is checked before the key, so with both blank only the name message
                ' appears; Trim makes whitespace-only input count as blank.
                If Me.rb_wkey.Checked Then
                    If Trim(Me.txtwname.Text) = "" Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointheirname, Me)
                        Exit Sub
                    Else
                        If Trim(Me.txtwkey.Text) = "" Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointhiskey, Me)
                            Exit Sub
                        End If
                    End If
                    ' The untrimmed text is passed on; Trim was used only for the blank test.
                    RegisterUser(Me.txtwname.Text, Me.txtwkey.Text)
                    Dim status As moduleReg.RegStatus
                    Dim lp As Integer = 0
                    Dim RC As moduleReg.RegCmd

                    RC = moduleReg.RegCmd.RC_CHECKONLY

                    status = moduleReg.RegDoReg(lp, RC)

                    ' Any status other than DR_REGISTERED shows the invalid-key message and keeps
                    ' the user on this panel to correct the entry.
                    If status <> moduleReg.RegStatus.DR_REGISTERED Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgAFMinvalidkey, Me)
                        Exit Sub

                    End If
                End If

                ' Only the state changes here; StateWiseDisplay at the end shows the Purchase
                ' panel.
                If Me.rb_purchase.Checked Then
                    state = RegState.Purchase
                End If


            Case RegState.Purchase
                ' If neither rb_online nor rb_fax is checked, state stays Purchase and Next
                ' changes nothing on screen.
                If Me.rb_online.Checked Then
                    state = RegState.Order
                End If
                If Me.rb_fax.Checked Then
                    state = RegState.FAX
                End If
            Case RegState.Order
                ' Choosing to order later just closes the form.
                If Me.rb_olater.Checked Then
                    Me.Close()
                End If
                If Me.rb_okey.Checked Then
                    If Trim(Me.txtoname.Text) = "" Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointheirname, Me)
                        Exit Sub
                    Else
                        If Trim(Me.txtokey.Text) = "" Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointhiskey, Me)
                            Exit Sub
                        End If
                    End If
                    ' Same name, key and RC_CHECKONLY sequence as the welcome panel, using the
                    ' order panel's inputs.
                    RegisterUser(Me.txtoname.Text, Me.txtokey.Text)

                    Dim status As moduleReg.RegStatus
                    Dim lp As Integer = 0
                    Dim RC As moduleReg.RegCmd

                    RC = moduleReg.RegCmd.RC_CHECKONLY

                    status = moduleReg.RegDoReg(lp, RC)

                    If status <> moduleReg.RegStatus.DR_REGISTERED Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgAFMinvalidkey, Me)
                        Exit Sub

                    End If

                End If
            Case RegState.FAX
                If Me.rb_flater.Checked Then
                    Me.Close()
                End If
                If Me.rb_fkey.Checked Then
                    If Trim(Me.txtfname.Text) = "" Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointheirname, Me)
                        Exit Sub
                    Else
                        If Trim(Me.txtfkey.Text) = "" Then
                            modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgSerialnointhiskey, Me)
                            Exit Sub
                        End If
                    End If
                    ' Same registration sequence again, using the fax panel's inputs.
                    RegisterUser(Me.txtfname.Text, Me.txtfkey.Text)


                    Dim status As moduleReg.RegStatus
                    Dim lp As Integer = 0
                    Dim RC As moduleReg.RegCmd

                    RC = moduleReg.RegCmd.RC_CHECKONLY

                    status = moduleReg.RegDoReg(lp, RC)

                    If status <> moduleReg.RegStatus.DR_REGISTERED Then
                        modAFMMessages.ShowMsgBox(AFM_Message.AFM_Messages.msgAFMinvalidkey, Me)
                        Exit Sub

                    End If

                End If
        End Select
        ' Reached by every path that did not Exit Sub, so the panel always matches the possibly
        ' changed state.
        StateWiseDisplay()
    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        ' The Mistery Guest (MSFT eVC guy) says I should call Hide() here
        '"otherwise you get a flash red MDI icon flash at the top left of the screen as
        'the Modal Window closes. It's ugly and annoys our users. Call Application.DoEvents() too."
        If bfromhlp = False Then
            ' Hide and DoEvents run only for a normal launch; when opened from help the form is
            ' closed directly.
            Me.Hide()
            Application.DoEvents()
        End If

        Me.Close()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' These three handlers keep the welcome name and key inputs enabled only while rb_wkey is
    ''' checked; each acts only on becoming checked, because the button being unchecked also raises
    ''' CheckedChanged.
    ''' </summary>
    Private Sub rb_purchase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_purchase.CheckedChanged
        If Me.rb_purchase.Checked Then
            btnfinish.Text = "&Next >"
            Me.txtwkey.Enabled = False
            Me.txtwname.Enabled = False
            Me.lblwkey.Enabled = False
            Me.lblwname.Enabled = False
        End If
    End Sub

    Private Sub rb_evaluate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_evaluate.CheckedChanged
        If Me.rb_evaluate.Checked Then
            btnfinish.Text = "&Finish"
            Me.txtwkey.Enabled = False
            Me.txtwname.Enabled = False
            Me.lblwkey.Enabled = False
            Me.lblwname.Enabled = False
        End If
    End Sub

    Private Sub rb_wkey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_wkey.CheckedChanged
        If Me.rb_wkey.Checked Then
            btnfinish.Text = "&Finish"
            Me.txtwkey.Enabled = True
            Me.txtwname.Enabled = True
            Me.lblwkey.Enabled = True
            Me.lblwname.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' On the fax panel, rb_flater disables the name and key inputs and rb_fkey enables them.
    ''' </summary>
    Private Sub rb_flater_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_flater.CheckedChanged
        If Me.rb_flater.Checked Then
            Me.txtfkey.Enabled = False
            Me.txtfname.Enabled = False
            Me.lblfkey.Enabled = False
            Me.lblfname.Enabled = False

        End If
    End Sub

    Private Sub rb_fkey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_fkey.CheckedChanged
        If Me.rb_fkey.Checked Then
            Me.txtfkey.Enabled = True
            Me.txtfname.Enabled = True
            Me.lblfkey.Enabled = True
            Me.lblfname.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' On the order panel, rb_olater disables the name and key inputs and rb_okey enables them.
    ''' </summary>
    Private Sub rb_olater_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_olater.CheckedChanged
        If Me.rb_olater.Checked Then
            Me.txtokey.Enabled = False
            Me.txtoname.Enabled = False
            Me.lblokey.Enabled = False
            Me.lbloname.Enabled = False

        End If
    End Sub

    Private Sub rb_okey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_okey.CheckedChanged
        If Me.rb_okey.Checked Then
            Me.txtokey.Enabled = True
            Me.txtoname.Enabled = True
            Me.lblokey.Enabled = True
            Me.lbloname.Enabled = True

        End If
    End Sub

    Private Sub btnorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnorder.Click

        'Change as per new order url on Talnevel's site
        Dim ordercmd As String


        ' Chr(34) wraps the address in double quotes so explorer receives it as a single argument.
        ordercmd = "explorer " & Chr(34) & "https://usd.swreg.org/cgi-bin/s.cgi?s=4280&p=4280afm1.x&v=0&d=0&q=1&t=" & Chr(34)

        ' With Wait set to True, Shell blocks this handler until the launched explorer process
        ' exits; the window opens maximized with focus.
        Shell(ordercmd, AppWinStyle.MaximizedFocus, True)
    End Sub


    ''' <summary>
    ''' Members take the values 0 to 3 in declaration order; the step order itself comes from
    ''' btnfinish_Click and btnback_Click, not from these numbers.
    ''' </summary>
    Public Enum RegState
        Welcome
        Purchase
        Order
        FAX
    End Enum

    
End Class
End Namespace
