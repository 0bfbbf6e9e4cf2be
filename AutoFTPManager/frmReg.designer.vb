Namespace AutoFTPManager
Partial Class frmReg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReg))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnlorder = New System.Windows.Forms.Panel
        Me.lbloname = New System.Windows.Forms.Label
        Me.lblorder = New System.Windows.Forms.Label
        Me.rb_okey = New System.Windows.Forms.RadioButton
        Me.rb_olater = New System.Windows.Forms.RadioButton
        Me.lblorder3 = New System.Windows.Forms.Label
        Me.btnorder = New System.Windows.Forms.Button
        Me.lblorder2 = New System.Windows.Forms.Label
        Me.txtokey = New System.Windows.Forms.TextBox
        Me.txtoname = New System.Windows.Forms.TextBox
        Me.lblokey = New System.Windows.Forms.Label
        Me.lblorder1 = New System.Windows.Forms.Label
        Me.grpline = New System.Windows.Forms.GroupBox
        Me.pnlpurchase = New System.Windows.Forms.Panel
        Me.rb_fax = New System.Windows.Forms.RadioButton
        Me.rb_online = New System.Windows.Forms.RadioButton
        Me.lblpurchase10 = New System.Windows.Forms.Label
        Me.lblpurchase11 = New System.Windows.Forms.Label
        Me.lblpurchase9 = New System.Windows.Forms.Label
        Me.lblpurchase8 = New System.Windows.Forms.Label
        Me.lblpurchase7 = New System.Windows.Forms.Label
        Me.lblpurchase6 = New System.Windows.Forms.Label
        Me.lblpurchase5 = New System.Windows.Forms.Label
        Me.lblpurchase4 = New System.Windows.Forms.Label
        Me.lblpurchase3 = New System.Windows.Forms.Label
        Me.lblpurchase2 = New System.Windows.Forms.Label
        Me.lblpurchase1 = New System.Windows.Forms.Label
        Me.lblpurchase = New System.Windows.Forms.Label
        Me.pnlfax = New System.Windows.Forms.Panel
        Me.rb_fkey = New System.Windows.Forms.RadioButton
        Me.rb_flater = New System.Windows.Forms.RadioButton
        Me.lblfname = New System.Windows.Forms.Label
        Me.txtfkey = New System.Windows.Forms.TextBox
        Me.txtfname = New System.Windows.Forms.TextBox
        Me.lblfkey = New System.Windows.Forms.Label
        Me.lnkfax = New System.Windows.Forms.LinkLabel
        Me.lblfax3 = New System.Windows.Forms.Label
        Me.lblfax2 = New System.Windows.Forms.Label
        Me.lblfax1 = New System.Windows.Forms.Label
        Me.lblmail = New System.Windows.Forms.Label
        Me.pnlwelcome = New System.Windows.Forms.Panel
        Me.lblRemoveLimitation = New System.Windows.Forms.Label
        Me.lblExpire = New System.Windows.Forms.Label
        Me.rb_wkey = New System.Windows.Forms.RadioButton
        Me.rb_purchase = New System.Windows.Forms.RadioButton
        Me.rb_evaluate = New System.Windows.Forms.RadioButton
        Me.lblwname = New System.Windows.Forms.Label
        Me.txtwkey = New System.Windows.Forms.TextBox
        Me.txtwname = New System.Windows.Forms.TextBox
        Me.lblwkey = New System.Windows.Forms.Label
        Me.lblwelcome2 = New System.Windows.Forms.Label
        Me.lblwelcome1 = New System.Windows.Forms.Label
        Me.lblwelcome = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.pnlButtonsPlace = New System.Windows.Forms.Panel
        Me.btncancel = New System.Windows.Forms.Button
        Me.btnfinish = New System.Windows.Forms.Button
        Me.btnback = New System.Windows.Forms.Button
        Me.ToolTipCtrl = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlDeletedItems = New System.Windows.Forms.Panel
        Me.prgdaysleft = New System.Windows.Forms.ProgressBar
        Me.lbldaysleft = New System.Windows.Forms.Label
        Me.pnlorder.SuspendLayout()
        Me.pnlpurchase.SuspendLayout()
        Me.pnlfax.SuspendLayout()
        Me.pnlwelcome.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlButtonsPlace.SuspendLayout()
        Me.pnlDeletedItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Bitmap)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 312)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'pnlorder
        '
        Me.pnlorder.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbloname, Me.lblorder, Me.rb_okey, Me.rb_olater, Me.lblorder3, Me.btnorder, Me.lblorder2, Me.txtokey, Me.txtoname, Me.lblokey, Me.lblorder1})
        Me.pnlorder.Location = New System.Drawing.Point(176, 0)
        Me.pnlorder.Name = "pnlorder"
        Me.pnlorder.Size = New System.Drawing.Size(336, 312)
        Me.pnlorder.TabIndex = 0
        '
        'lbloname
        '
        Me.lbloname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbloname.Location = New System.Drawing.Point(8, 260)
        Me.lbloname.Name = "lbloname"
        Me.lbloname.Size = New System.Drawing.Size(40, 16)
        Me.lbloname.TabIndex = 36
        Me.lbloname.Text = "Name"
        '
        'lblorder
        '
        Me.lblorder.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblorder.Location = New System.Drawing.Point(8, 8)
        Me.lblorder.Name = "lblorder"
        Me.lblorder.Size = New System.Drawing.Size(112, 24)
        Me.lblorder.TabIndex = 29
        Me.lblorder.Text = "Order Now"
        '
        'rb_okey
        '
        Me.rb_okey.Checked = True
        Me.rb_okey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_okey.Location = New System.Drawing.Point(8, 224)
        Me.rb_okey.Name = "rb_okey"
        Me.rb_okey.Size = New System.Drawing.Size(224, 16)
        Me.rb_okey.TabIndex = 35
        Me.rb_okey.TabStop = True
        Me.rb_okey.Text = "I have a software key."
        '
        'rb_olater
        '
        Me.rb_olater.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_olater.Location = New System.Drawing.Point(8, 206)
        Me.rb_olater.Name = "rb_olater"
        Me.rb_olater.Size = New System.Drawing.Size(224, 16)
        Me.rb_olater.TabIndex = 34
        Me.rb_olater.Text = "I will enter it later after I have received it."
        '
        'lblorder3
        '
        Me.lblorder3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblorder3.Location = New System.Drawing.Point(8, 148)
        Me.lblorder3.Name = "lblorder3"
        Me.lblorder3.Size = New System.Drawing.Size(320, 40)
        Me.lblorder3.TabIndex = 33
        Me.lblorder3.Text = "After you complete the process a software key will be mailed to you. Enter the ke" & _
            "y in the field below and click  finish to start using Auto FTP Manager"
        '
        'btnorder
        '
        Me.btnorder.Location = New System.Drawing.Point(8, 116)
        Me.btnorder.Name = "btnorder"
        Me.btnorder.Size = New System.Drawing.Size(90, 23)
        Me.btnorder.TabIndex = 0
        Me.btnorder.Text = "Order Online ..."
        '
        'lblorder2
        '
        Me.lblorder2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblorder2.Location = New System.Drawing.Point(8, 92)
        Me.lblorder2.Name = "lblorder2"
        Me.lblorder2.Size = New System.Drawing.Size(320, 23)
        Me.lblorder2.TabIndex = 31
        Me.lblorder2.Text = "You can get an instant delivery with all major credit cards."
        '
        'txtokey
        '
        Me.txtokey.Location = New System.Drawing.Point(56, 276)
        Me.txtokey.Name = "txtokey"
        Me.txtokey.Size = New System.Drawing.Size(272, 20)
        Me.txtokey.TabIndex = 2
        Me.txtokey.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtokey, "Specify registration key")
        '
        'txtoname
        '
        Me.txtoname.Location = New System.Drawing.Point(56, 252)
        Me.txtoname.Name = "txtoname"
        Me.txtoname.Size = New System.Drawing.Size(272, 20)
        Me.txtoname.TabIndex = 1
        Me.txtoname.Text = ""
        Me.ToolTipCtrl.SetToolTip(Me.txtoname, "Specify user name")
        '
        'lblokey
        '
        Me.lblokey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblokey.Location = New System.Drawing.Point(8, 284)
        Me.lblokey.Name = "lblokey"
        Me.lblokey.Size = New System.Drawing.Size(25, 16)
        Me.lblokey.TabIndex = 37
        Me.lblokey.Text = "Key"
        '
        'lblorder1
        '
        Me.lblorder1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblorder1.Location = New System.Drawing.Point(8, 44)
        Me.lblorder1.Name = "lblorder1"
        Me.lblorder1.Size = New System.Drawing.Size(320, 40)
        Me.lblorder1.TabIndex = 30
        Me.lblorder1.Text = "You have decided to purchase Auto FTP Manager online through our website . Please" & _
            " click on the ""Order"" button and  follow the simple instructions to place your or" & _
            "der."
        '
        'grpline
        '
        Me.grpline.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpline.Location = New System.Drawing.Point(0, 312)
        Me.grpline.Name = "grpline"
        Me.grpline.Size = New System.Drawing.Size(512, 8)
        Me.grpline.TabIndex = 21
        Me.grpline.TabStop = False
        '
        'pnlpurchase
        '
        Me.pnlpurchase.Controls.AddRange(New System.Windows.Forms.Control() {Me.rb_fax, Me.rb_online, Me.lblpurchase10, Me.lblpurchase11, Me.lblpurchase9, Me.lblpurchase8, Me.lblpurchase7, Me.lblpurchase6, Me.lblpurchase5, Me.lblpurchase4, Me.lblpurchase3, Me.lblpurchase2, Me.lblpurchase1, Me.lblpurchase})
        Me.pnlpurchase.Location = New System.Drawing.Point(8, 368)
        Me.pnlpurchase.Name = "pnlpurchase"
        Me.pnlpurchase.Size = New System.Drawing.Size(336, 312)
        Me.pnlpurchase.TabIndex = 0
        '
        'rb_fax
        '
        Me.rb_fax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_fax.Location = New System.Drawing.Point(8, 288)
        Me.rb_fax.Name = "rb_fax"
        Me.rb_fax.Size = New System.Drawing.Size(256, 16)
        Me.rb_fax.TabIndex = 1
        Me.rb_fax.Text = "I want to purchase via Mail,FAX or Phone."
        '
        'rb_online
        '
        Me.rb_online.Checked = True
        Me.rb_online.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_online.Location = New System.Drawing.Point(8, 270)
        Me.rb_online.Name = "rb_online"
        Me.rb_online.Size = New System.Drawing.Size(224, 16)
        Me.rb_online.TabIndex = 0
        Me.rb_online.TabStop = True
        Me.rb_online.Text = "I want to purchase online."
        '
        'lblpurchase10
        '
        Me.lblpurchase10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase10.Location = New System.Drawing.Point(8, 184)
        Me.lblpurchase10.Name = "lblpurchase10"
        Me.lblpurchase10.Size = New System.Drawing.Size(304, 16)
        Me.lblpurchase10.TabIndex = 31
        Me.lblpurchase10.Text = "* FREE Lifetime Technical Support"
        '
        'lblpurchase11
        '
        Me.lblpurchase11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase11.Location = New System.Drawing.Point(8, 215)
        Me.lblpurchase11.Name = "lblpurchase11"
        Me.lblpurchase11.Size = New System.Drawing.Size(336, 40)
        Me.lblpurchase11.TabIndex = 30
        Me.lblpurchase11.Text = "If you have an internet connection you may purchase immediately through our websi" & _
            "te by selecting the purchase online option button."
        '
        'lblpurchase9
        '
        Me.lblpurchase9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase9.Location = New System.Drawing.Point(8, 168)
        Me.lblpurchase9.Name = "lblpurchase9"
        Me.lblpurchase9.Size = New System.Drawing.Size(304, 16)
        Me.lblpurchase9.TabIndex = 29
        Me.lblpurchase9.Text = "* FREE updates within the same major version"
        '
        'lblpurchase8
        '
        Me.lblpurchase8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase8.Location = New System.Drawing.Point(8, 152)
        Me.lblpurchase8.Name = "lblpurchase8"
        Me.lblpurchase8.Size = New System.Drawing.Size(304, 16)
        Me.lblpurchase8.TabIndex = 28
        Me.lblpurchase8.Text = "* No more reminders"
        '
        'lblpurchase7
        '
        Me.lblpurchase7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase7.Location = New System.Drawing.Point(8, 136)
        Me.lblpurchase7.Name = "lblpurchase7"
        Me.lblpurchase7.Size = New System.Drawing.Size(304, 16)
        Me.lblpurchase7.TabIndex = 27
        Me.lblpurchase7.Text = "* Schedule tasks for Synchronization, Backup and Cleanup"
        '
        'lblpurchase6
        '
        Me.lblpurchase6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase6.Location = New System.Drawing.Point(8, 120)
        Me.lblpurchase6.Name = "lblpurchase6"
        Me.lblpurchase6.Size = New System.Drawing.Size(304, 16)
        Me.lblpurchase6.TabIndex = 25
        Me.lblpurchase6.Text = "* Creation of new profiles and synchronization of profiles."
        '
        'lblpurchase5
        '
        Me.lblpurchase5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase5.Location = New System.Drawing.Point(8, 96)
        Me.lblpurchase5.Name = "lblpurchase5"
        Me.lblpurchase5.Size = New System.Drawing.Size(104, 16)
        Me.lblpurchase5.TabIndex = 24
        Me.lblpurchase5.Text = "Benefits include :"
        '
        'lblpurchase4
        '
        Me.lblpurchase4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase4.Location = New System.Drawing.Point(8, 72)
        Me.lblpurchase4.Name = "lblpurchase4"
        Me.lblpurchase4.Size = New System.Drawing.Size(312, 16)
        Me.lblpurchase4.TabIndex = 23
        Me.lblpurchase4.Text = "NOTE : Prices are subject to change without prior notice."
        '
        'lblpurchase3
        '
        Me.lblpurchase3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase3.Location = New System.Drawing.Point(248, 48)
        Me.lblpurchase3.Name = "lblpurchase3"
        Me.lblpurchase3.Size = New System.Drawing.Size(56, 16)
        Me.lblpurchase3.TabIndex = 22
        Me.lblpurchase3.Text = "$ 19.95"
        '
        'lblpurchase2
        '
        Me.lblpurchase2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase2.Location = New System.Drawing.Point(8, 48)
        Me.lblpurchase2.Name = "lblpurchase2"
        Me.lblpurchase2.Size = New System.Drawing.Size(136, 16)
        Me.lblpurchase2.TabIndex = 21
        Me.lblpurchase2.Text = "Single user license"
        '
        'lblpurchase1
        '
        Me.lblpurchase1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase1.Location = New System.Drawing.Point(8, 32)
        Me.lblpurchase1.Name = "lblpurchase1"
        Me.lblpurchase1.Size = New System.Drawing.Size(320, 16)
        Me.lblpurchase1.TabIndex = 20
        Me.lblpurchase1.Text = "Thankyou for choosing to purchase Auto FTP Manager."
        '
        'lblpurchase
        '
        Me.lblpurchase.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpurchase.Location = New System.Drawing.Point(8, 8)
        Me.lblpurchase.Name = "lblpurchase"
        Me.lblpurchase.Size = New System.Drawing.Size(112, 24)
        Me.lblpurchase.TabIndex = 19
        Me.lblpurchase.Text = "Purchase"
        '
        'pnlfax
        '
        Me.pnlfax.Controls.AddRange(New System.Windows.Forms.Control() {Me.rb_fkey, Me.rb_flater, Me.lblfname, Me.txtfkey, Me.txtfname, Me.lblfkey, Me.lnkfax, Me.lblfax3, Me.lblfax2, Me.lblfax1, Me.lblmail})
        Me.pnlfax.Location = New System.Drawing.Point(528, 0)
        Me.pnlfax.Name = "pnlfax"
        Me.pnlfax.Size = New System.Drawing.Size(336, 312)
        Me.pnlfax.TabIndex = 0
        '
        'rb_fkey
        '
        Me.rb_fkey.Checked = True
        Me.rb_fkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_fkey.Location = New System.Drawing.Point(8, 220)
        Me.rb_fkey.Name = "rb_fkey"
        Me.rb_fkey.Size = New System.Drawing.Size(224, 16)
        Me.rb_fkey.TabIndex = 2
        Me.rb_fkey.TabStop = True
        Me.rb_fkey.Text = "I have a software key."
        '
        'rb_flater
        '
        Me.rb_flater.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_flater.Location = New System.Drawing.Point(8, 201)
        Me.rb_flater.Name = "rb_flater"
        Me.rb_flater.Size = New System.Drawing.Size(224, 16)
        Me.rb_flater.TabIndex = 1
        Me.rb_flater.Text = "I will enter it later after I have received it."
        '
        'lblfname
        '
        Me.lblfname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfname.Location = New System.Drawing.Point(8, 256)
        Me.lblfname.Name = "lblfname"
        Me.lblfname.Size = New System.Drawing.Size(40, 16)
        Me.lblfname.TabIndex = 40
        Me.lblfname.Text = "Name"
        '
        'txtfkey
        '
        Me.txtfkey.Location = New System.Drawing.Point(56, 272)
        Me.txtfkey.Name = "txtfkey"
        Me.txtfkey.Size = New System.Drawing.Size(272, 20)
        Me.txtfkey.TabIndex = 4
        Me.txtfkey.Text = ""
        '
        'txtfname
        '
        Me.txtfname.Location = New System.Drawing.Point(56, 248)
        Me.txtfname.Name = "txtfname"
        Me.txtfname.Size = New System.Drawing.Size(272, 20)
        Me.txtfname.TabIndex = 3
        Me.txtfname.Text = ""
        '
        'lblfkey
        '
        Me.lblfkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfkey.Location = New System.Drawing.Point(8, 279)
        Me.lblfkey.Name = "lblfkey"
        Me.lblfkey.Size = New System.Drawing.Size(25, 16)
        Me.lblfkey.TabIndex = 41
        Me.lblfkey.Text = "Key"
        '
        'lnkfax
        '
        Me.lnkfax.Location = New System.Drawing.Point(8, 80)
        Me.lnkfax.Name = "lnkfax"
        Me.lnkfax.Size = New System.Drawing.Size(320, 23)
        Me.lnkfax.TabIndex = 0
        Me.lnkfax.TabStop = True
        Me.lnkfax.Text = "http://talnevel.com/afm_pricing.aspx"
        '
        'lblfax3
        '
        Me.lblfax3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfax3.Location = New System.Drawing.Point(8, 160)
        Me.lblfax3.Name = "lblfax3"
        Me.lblfax3.Size = New System.Drawing.Size(336, 32)
        Me.lblfax3.TabIndex = 30
        Me.lblfax3.Text = "A software key will be sent to you when your order is processed . Please enter thi" & _
            "s key along with your name in the fields below."
        '
        'lblfax2
        '
        Me.lblfax2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfax2.Location = New System.Drawing.Point(8, 104)
        Me.lblfax2.Name = "lblfax2"
        Me.lblfax2.Size = New System.Drawing.Size(320, 48)
        Me.lblfax2.TabIndex = 27
        Me.lblfax2.Text = "You can use our toll-free order hotlines and FAX 24 hours,7 days a week in over 2" & _
            "0 countries ! You can also pay via US check ,UK cheque,Mail Order,British Postal " & _
            "Order and PayPal."
        '
        'lblfax1
        '
        Me.lblfax1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfax1.Location = New System.Drawing.Point(8, 40)
        Me.lblfax1.Name = "lblfax1"
        Me.lblfax1.Size = New System.Drawing.Size(320, 40)
        Me.lblfax1.TabIndex = 20
        Me.lblfax1.Text = "Please click on the following link first and then click the ""Buy Now"" in the web " & _
            "page that is invoked and follow the simple instructions to place your order."
        '
        'lblmail
        '
        Me.lblmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmail.Location = New System.Drawing.Point(8, 8)
        Me.lblmail.Name = "lblmail"
        Me.lblmail.Size = New System.Drawing.Size(176, 24)
        Me.lblmail.TabIndex = 19
        Me.lblmail.Text = "Mail , FAX or Phone"
        '
        'pnlwelcome
        '
        Me.pnlwelcome.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRemoveLimitation, Me.lblExpire, Me.rb_wkey, Me.rb_purchase, Me.rb_evaluate, Me.lblwname, Me.txtwkey, Me.txtwname, Me.lblwkey, Me.lblwelcome2, Me.lblwelcome1, Me.lblwelcome})
        Me.pnlwelcome.Location = New System.Drawing.Point(624, 352)
        Me.pnlwelcome.Name = "pnlwelcome"
        Me.pnlwelcome.Size = New System.Drawing.Size(355, 312)
        Me.pnlwelcome.TabIndex = 0
        '
        'lblRemoveLimitation
        '
        Me.lblRemoveLimitation.Location = New System.Drawing.Point(8, 127)
        Me.lblRemoveLimitation.Name = "lblRemoveLimitation"
        Me.lblRemoveLimitation.Size = New System.Drawing.Size(320, 15)
        Me.lblRemoveLimitation.TabIndex = 64
        Me.lblRemoveLimitation.Text = "To remove this limitation, please register. "
        '
        'lblExpire
        '
        Me.lblExpire.Location = New System.Drawing.Point(8, 86)
        Me.lblExpire.Name = "lblExpire"
        Me.lblExpire.Size = New System.Drawing.Size(340, 28)
        Me.lblExpire.TabIndex = 63
        Me.lblExpire.Text = "Note: The evaluation version of Auto FTP Manager permits a maximum of 100 files to" & _
            " be uploaded or downloaded."
        '
        'rb_wkey
        '
        Me.rb_wkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_wkey.Location = New System.Drawing.Point(8, 226)
        Me.rb_wkey.Name = "rb_wkey"
        Me.rb_wkey.Size = New System.Drawing.Size(272, 16)
        Me.rb_wkey.TabIndex = 2
        Me.rb_wkey.Text = "I have a software key."
        '
        'rb_purchase
        '
        Me.rb_purchase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_purchase.Location = New System.Drawing.Point(8, 196)
        Me.rb_purchase.Name = "rb_purchase"
        Me.rb_purchase.Size = New System.Drawing.Size(272, 16)
        Me.rb_purchase.TabIndex = 1
        Me.rb_purchase.Text = "I would like to purchase Auto FTP Manager."
        '
        'rb_evaluate
        '
        Me.rb_evaluate.Checked = True
        Me.rb_evaluate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_evaluate.Location = New System.Drawing.Point(8, 164)
        Me.rb_evaluate.Name = "rb_evaluate"
        Me.rb_evaluate.Size = New System.Drawing.Size(280, 16)
        Me.rb_evaluate.TabIndex = 0
        Me.rb_evaluate.TabStop = True
        Me.rb_evaluate.Text = "I would like to evaluate Auto FTP Manager."
        '
        'lblwname
        '
        Me.lblwname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwname.Location = New System.Drawing.Point(8, 257)
        Me.lblwname.Name = "lblwname"
        Me.lblwname.Size = New System.Drawing.Size(40, 16)
        Me.lblwname.TabIndex = 40
        Me.lblwname.Text = "Name"
        '
        'txtwkey
        '
        Me.txtwkey.Location = New System.Drawing.Point(56, 289)
        Me.txtwkey.Name = "txtwkey"
        Me.txtwkey.Size = New System.Drawing.Size(272, 20)
        Me.txtwkey.TabIndex = 4
        Me.txtwkey.Text = ""
        '
        'txtwname
        '
        Me.txtwname.Location = New System.Drawing.Point(56, 257)
        Me.txtwname.Name = "txtwname"
        Me.txtwname.Size = New System.Drawing.Size(272, 20)
        Me.txtwname.TabIndex = 3
        Me.txtwname.Text = ""
        '
        'lblwkey
        '
        Me.lblwkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwkey.Location = New System.Drawing.Point(8, 289)
        Me.lblwkey.Name = "lblwkey"
        Me.lblwkey.Size = New System.Drawing.Size(25, 16)
        Me.lblwkey.TabIndex = 41
        Me.lblwkey.Text = "Key"
        '
        'lblwelcome2
        '
        Me.lblwelcome2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwelcome2.Location = New System.Drawing.Point(8, 41)
        Me.lblwelcome2.Name = "lblwelcome2"
        Me.lblwelcome2.Size = New System.Drawing.Size(320, 32)
        Me.lblwelcome2.TabIndex = 27
        Me.lblwelcome2.Text = "If you have already purchased Auto FTP Manager please enter the software key you h" & _
            "ave received from Talnevel now."
        '
        'lblwelcome1
        '
        Me.lblwelcome1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwelcome1.Location = New System.Drawing.Point(8, 10)
        Me.lblwelcome1.Name = "lblwelcome1"
        Me.lblwelcome1.Size = New System.Drawing.Size(320, 18)
        Me.lblwelcome1.TabIndex = 20
        Me.lblwelcome1.Text = "Thank you for using Auto FTP Manager "
        '
        'lblwelcome
        '
        Me.lblwelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwelcome.Location = New System.Drawing.Point(8, 8)
        Me.lblwelcome.Name = "lblwelcome"
        Me.lblwelcome.Size = New System.Drawing.Size(176, 18)
        Me.lblwelcome.TabIndex = 19
        Me.lblwelcome.Text = "Welcome"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlButtonsPlace})
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 327)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(522, 32)
        Me.pnlButtons.TabIndex = 0
        '
        'pnlButtonsPlace
        '
        Me.pnlButtonsPlace.Controls.AddRange(New System.Windows.Forms.Control() {Me.btncancel, Me.btnfinish, Me.btnback})
        Me.pnlButtonsPlace.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlButtonsPlace.Location = New System.Drawing.Point(282, 0)
        Me.pnlButtonsPlace.Name = "pnlButtonsPlace"
        Me.pnlButtonsPlace.Size = New System.Drawing.Size(240, 32)
        Me.pnlButtonsPlace.TabIndex = 34
        '
        'btncancel
        '
        Me.btncancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btncancel.Location = New System.Drawing.Point(161, 4)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.TabIndex = 2
        Me.btncancel.Text = "&Cancel"
        '
        'btnfinish
        '
        Me.btnfinish.Location = New System.Drawing.Point(81, 4)
        Me.btnfinish.Name = "btnfinish"
        Me.btnfinish.TabIndex = 1
        Me.btnfinish.Text = "&Finish"
        '
        'btnback
        '
        Me.btnback.Location = New System.Drawing.Point(2, 4)
        Me.btnback.Name = "btnback"
        Me.btnback.TabIndex = 0
        Me.btnback.Text = "< &Back"
        '
        'pnlDeletedItems
        '
        Me.pnlDeletedItems.Controls.AddRange(New System.Windows.Forms.Control() {Me.prgdaysleft, Me.lbldaysleft})
        Me.pnlDeletedItems.Location = New System.Drawing.Point(368, 352)
        Me.pnlDeletedItems.Name = "pnlDeletedItems"
        Me.pnlDeletedItems.TabIndex = 22
        Me.pnlDeletedItems.Visible = False
        '
        'prgdaysleft
        '
        Me.prgdaysleft.Location = New System.Drawing.Point(-70, 78)
        Me.prgdaysleft.Maximum = 30
        Me.prgdaysleft.Name = "prgdaysleft"
        Me.prgdaysleft.Size = New System.Drawing.Size(320, 16)
        Me.prgdaysleft.Step = 1
        Me.prgdaysleft.TabIndex = 61
        Me.prgdaysleft.Visible = False
        '
        'lbldaysleft
        '
        Me.lbldaysleft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldaysleft.Location = New System.Drawing.Point(-70, 62)
        Me.lbldaysleft.Name = "lbldaysleft"
        Me.lbldaysleft.Size = New System.Drawing.Size(336, 16)
        Me.lbldaysleft.TabIndex = 60
        Me.lbldaysleft.Text = "You have _ days left for your evaluation period."
        Me.lbldaysleft.Visible = False
        '
        'frmReg
        '
        Me.AcceptButton = Me.btnfinish
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btncancel
        Me.ClientSize = New System.Drawing.Size(522, 359)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlDeletedItems, Me.pnlButtons, Me.pnlwelcome, Me.pnlfax, Me.pnlpurchase, Me.grpline, Me.pnlorder, Me.PictureBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto FTP Manager Registration"
        Me.pnlorder.ResumeLayout(False)
        Me.pnlpurchase.ResumeLayout(False)
        Me.pnlfax.ResumeLayout(False)
        Me.pnlwelcome.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtonsPlace.ResumeLayout(False)
        Me.pnlDeletedItems.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents grpline As System.Windows.Forms.GroupBox
    Friend WithEvents lblpurchase As System.Windows.Forms.Label
    Friend WithEvents lblpurchase1 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase2 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase3 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase4 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase5 As System.Windows.Forms.Label
    Friend WithEvents lblorder As System.Windows.Forms.Label
    Friend WithEvents rb_okey As System.Windows.Forms.RadioButton
    Friend WithEvents rb_olater As System.Windows.Forms.RadioButton
    Public WithEvents lblorder3 As System.Windows.Forms.Label
    Friend WithEvents btnorder As System.Windows.Forms.Button
    Friend WithEvents lblorder2 As System.Windows.Forms.Label
    Friend WithEvents txtokey As System.Windows.Forms.TextBox
    Friend WithEvents txtoname As System.Windows.Forms.TextBox
    Friend WithEvents lblorder1 As System.Windows.Forms.Label
    Friend WithEvents pnlorder As System.Windows.Forms.Panel
    Friend WithEvents pnlpurchase As System.Windows.Forms.Panel
    Friend WithEvents rb_online As System.Windows.Forms.RadioButton
    Friend WithEvents rb_fax As System.Windows.Forms.RadioButton
    Friend WithEvents lnkfax As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlfax As System.Windows.Forms.Panel
    Friend WithEvents lblfax3 As System.Windows.Forms.Label
    Friend WithEvents lblfax2 As System.Windows.Forms.Label
    Friend WithEvents lblfax1 As System.Windows.Forms.Label
    Friend WithEvents txtfkey As System.Windows.Forms.TextBox
    Friend WithEvents txtfname As System.Windows.Forms.TextBox
    Friend WithEvents rb_fkey As System.Windows.Forms.RadioButton
    Friend WithEvents rb_flater As System.Windows.Forms.RadioButton
    Friend WithEvents lblwelcome2 As System.Windows.Forms.Label
    Friend WithEvents lblwelcome1 As System.Windows.Forms.Label
    Friend WithEvents lblwelcome As System.Windows.Forms.Label
    Friend WithEvents pnlwelcome As System.Windows.Forms.Panel
    Friend WithEvents lbloname As System.Windows.Forms.Label
    Friend WithEvents lblokey As System.Windows.Forms.Label
    Friend WithEvents lblfname As System.Windows.Forms.Label
    Friend WithEvents lblfkey As System.Windows.Forms.Label
    Friend WithEvents rb_purchase As System.Windows.Forms.RadioButton
    Friend WithEvents rb_evaluate As System.Windows.Forms.RadioButton
    Friend WithEvents lblwname As System.Windows.Forms.Label
    Friend WithEvents txtwkey As System.Windows.Forms.TextBox
    Friend WithEvents txtwname As System.Windows.Forms.TextBox
    Friend WithEvents lblwkey As System.Windows.Forms.Label
    Friend WithEvents rb_wkey As System.Windows.Forms.RadioButton
    Friend WithEvents lblpurchase10 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase11 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase9 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase8 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase7 As System.Windows.Forms.Label
    Friend WithEvents lblpurchase6 As System.Windows.Forms.Label
    Friend WithEvents lblmail As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlButtonsPlace As System.Windows.Forms.Panel
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents btnfinish As System.Windows.Forms.Button
    Friend WithEvents btnback As System.Windows.Forms.Button
    Friend WithEvents ToolTipCtrl As System.Windows.Forms.ToolTip
    Friend WithEvents pnlDeletedItems As System.Windows.Forms.Panel
    Friend WithEvents prgdaysleft As System.Windows.Forms.ProgressBar
    Friend WithEvents lbldaysleft As System.Windows.Forms.Label
    Friend WithEvents lblExpire As System.Windows.Forms.Label
    Friend WithEvents lblRemoveLimitation As System.Windows.Forms.Label
End Class
End Namespace
