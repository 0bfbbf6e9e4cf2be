Namespace AutoFTPManager
Partial Class frmabout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblabout As System.Windows.Forms.Label
    Friend WithEvents lblcopyright As System.Windows.Forms.Label
    Friend WithEvents grpabout As System.Windows.Forms.GroupBox
    Friend WithEvents lblregistration As System.Windows.Forms.Label
    Friend WithEvents lblwarning As System.Windows.Forms.Label
    Friend WithEvents lbldaysleft As System.Windows.Forms.Label
    Friend WithEvents btnregister As System.Windows.Forms.Button
    Friend WithEvents grpline As System.Windows.Forms.GroupBox
    Friend WithEvents btnsupport As System.Windows.Forms.Button
    Friend WithEvents btnok As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmabout))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblabout = New System.Windows.Forms.Label()
        Me.lblcopyright = New System.Windows.Forms.Label()
        Me.grpabout = New System.Windows.Forms.GroupBox()
        Me.btnregister = New System.Windows.Forms.Button()
        Me.lbldaysleft = New System.Windows.Forms.Label()
        Me.lblregistration = New System.Windows.Forms.Label()
        Me.lblwarning = New System.Windows.Forms.Label()
        Me.grpline = New System.Windows.Forms.GroupBox()
        Me.btnsupport = New System.Windows.Forms.Button()
        Me.btnok = New System.Windows.Forms.Button()
        Me.grpabout.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 240)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblabout
        '
        Me.lblabout.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblabout.Location = New System.Drawing.Point(104, 0)
        Me.lblabout.Name = "lblabout"
        Me.lblabout.Size = New System.Drawing.Size(328, 24)
        Me.lblabout.TabIndex = 1
        Me.lblabout.Text = "Auto FTP Manager "
        Me.lblabout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblcopyright
        '
        Me.lblcopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcopyright.Location = New System.Drawing.Point(104, 24)
        Me.lblcopyright.Name = "lblcopyright"
        Me.lblcopyright.Size = New System.Drawing.Size(328, 23)
        Me.lblcopyright.TabIndex = 2
        Me.lblcopyright.Text = "Copyright (c) 2001-2003 Talnevel. All Rights Reserved ."
        '
        'grpabout
        '
        Me.grpabout.Controls.Add(Me.btnregister)
        Me.grpabout.Controls.Add(Me.lbldaysleft)
        Me.grpabout.Controls.Add(Me.lblregistration)
        Me.grpabout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpabout.Location = New System.Drawing.Point(104, 64)
        Me.grpabout.Name = "grpabout"
        Me.grpabout.Size = New System.Drawing.Size(312, 99)
        Me.grpabout.TabIndex = 3
        Me.grpabout.TabStop = False
        '
        'btnregister
        '
        Me.btnregister.Location = New System.Drawing.Point(224, 64)
        Me.btnregister.Name = "btnregister"
        Me.btnregister.TabIndex = 0
        Me.btnregister.Text = "&Register..."
        '
        'lbldaysleft
        '
        Me.lbldaysleft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldaysleft.Location = New System.Drawing.Point(8, 40)
        Me.lbldaysleft.Name = "lbldaysleft"
        Me.lbldaysleft.Size = New System.Drawing.Size(296, 23)
        Me.lbldaysleft.TabIndex = 5
        Me.lbldaysleft.Text = "You have _ days left for your evaluation period."
        '
        'lblregistration
        '
        Me.lblregistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblregistration.Location = New System.Drawing.Point(8, 16)
        Me.lblregistration.Name = "lblregistration"
        Me.lblregistration.Size = New System.Drawing.Size(292, 16)
        Me.lblregistration.TabIndex = 4
        Me.lblregistration.Text = "This is an unregistered version."
        '
        'lblwarning
        '
        Me.lblwarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwarning.Location = New System.Drawing.Point(104, 192)
        Me.lblwarning.Name = "lblwarning"
        Me.lblwarning.Size = New System.Drawing.Size(312, 48)
        Me.lblwarning.TabIndex = 4
        Me.lblwarning.Text = "Warning :This computer program is protected by copyright law and international tre" & _
        "aties. Unauthorized distribution of this page or, any  portion of it, may  result" & _
        " in severe civil and criminal penalties, and will be procecuted to the maximum e" & _
        "xtent possible under law."
        '
        'grpline
        '
        Me.grpline.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpline.Location = New System.Drawing.Point(0, 237)
        Me.grpline.Name = "grpline"
        Me.grpline.Size = New System.Drawing.Size(424, 8)
        Me.grpline.TabIndex = 5
        Me.grpline.TabStop = False
        '
        'btnsupport
        '
        Me.btnsupport.Location = New System.Drawing.Point(264, 256)
        Me.btnsupport.Name = "btnsupport"
        Me.btnsupport.TabIndex = 6
        Me.btnsupport.Text = "&Support..."
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(344, 256)
        Me.btnok.Name = "btnok"
        Me.btnok.TabIndex = 7
        Me.btnok.Text = "&OK"
        '
        'frmabout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 287)
        Me.Controls.Add(Me.btnok)
        Me.Controls.Add(Me.btnsupport)
        Me.Controls.Add(Me.grpline)
        Me.Controls.Add(Me.lblwarning)
        Me.Controls.Add(Me.grpabout)
        Me.Controls.Add(Me.lblcopyright)
        Me.Controls.Add(Me.lblabout)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmabout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Auto FTP Manager"
        Me.grpabout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
