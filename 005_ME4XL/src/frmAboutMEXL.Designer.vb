<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAboutMEXL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAboutMEXL))
        Me.LinkEmail = New System.Windows.Forms.LinkLabel
        Me.LinkURL = New System.Windows.Forms.LinkLabel
        Me.btnActivateOnline = New System.Windows.Forms.Button
        Me.txtAboutDolphin = New System.Windows.Forms.TextBox
        Me.txtAboutOS = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTop = New System.Windows.Forms.Label
        Me.linkBook = New System.Windows.Forms.LinkLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnBuyNow = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnDeactivate = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnActivateManually = New System.Windows.Forms.Button
        Me.lblDaysLeft = New System.Windows.Forms.Label
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LinkEmail
        '
        Me.LinkEmail.LinkArea = New System.Windows.Forms.LinkArea(15, 80)
        Me.LinkEmail.Location = New System.Drawing.Point(8, 184)
        Me.LinkEmail.Name = "LinkEmail"
        Me.LinkEmail.Size = New System.Drawing.Size(320, 16)
        Me.LinkEmail.TabIndex = 11
        Me.LinkEmail.TabStop = True
        Me.LinkEmail.Text = "or email us at support@analyticsvendor.example"
        Me.LinkEmail.UseCompatibleTextRendering = True
        '
        'LinkURL
        '
        Me.LinkURL.Location = New System.Drawing.Point(8, 168)
        Me.LinkURL.Name = "LinkURL"
        Me.LinkURL.Size = New System.Drawing.Size(240, 16)
        Me.LinkURL.TabIndex = 10
        Me.LinkURL.TabStop = True
        Me.LinkURL.Text = "http://www.analyticsvendor.example/"
        '
        'btnActivateOnline
        '
        Me.btnActivateOnline.Location = New System.Drawing.Point(8, 356)
        Me.btnActivateOnline.Name = "btnActivateOnline"
        Me.btnActivateOnline.Size = New System.Drawing.Size(150, 23)
        Me.btnActivateOnline.TabIndex = 14
        Me.btnActivateOnline.Text = "Activate Online"
        '
        'txtAboutDolphin
        '
        Me.txtAboutDolphin.Location = New System.Drawing.Point(8, 278)
        Me.txtAboutDolphin.Multiline = True
        Me.txtAboutDolphin.Name = "txtAboutDolphin"
        Me.txtAboutDolphin.ReadOnly = True
        Me.txtAboutDolphin.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAboutDolphin.Size = New System.Drawing.Size(408, 72)
        Me.txtAboutDolphin.TabIndex = 13
        '
        'txtAboutOS
        '
        Me.txtAboutOS.Location = New System.Drawing.Point(8, 208)
        Me.txtAboutOS.Multiline = True
        Me.txtAboutOS.Name = "txtAboutOS"
        Me.txtAboutOS.ReadOnly = True
        Me.txtAboutOS.Size = New System.Drawing.Size(408, 64)
        Me.txtAboutOS.TabIndex = 12
        Me.txtAboutOS.Text = "txtAboutOS"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "For more information, please visit our website at"
        '
        'lblTop
        '
        Me.lblTop.Location = New System.Drawing.Point(104, 8)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(312, 88)
        Me.lblTop.TabIndex = 16
        Me.lblTop.Text = resources.GetString("lblTop.Text")
        '
        'linkBook
        '
        Me.linkBook.LinkArea = New System.Windows.Forms.LinkArea(0, 47)
        Me.linkBook.Location = New System.Drawing.Point(8, 120)
        Me.linkBook.Name = "linkBook"
        Me.linkBook.Size = New System.Drawing.Size(408, 32)
        Me.linkBook.TabIndex = 17
        Me.linkBook.TabStop = True
        Me.linkBook.Text = "Principles of Marketing Engineering 2nd Edition by Jane Q. Author, John R. Writ" & _
            "er, and Alex Sample"
        Me.linkBook.UseCompatibleTextRendering = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 96)
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(337, 385)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "&OK"
        '
        'btnBuyNow
        '
        Me.btnBuyNow.Location = New System.Drawing.Point(172, 356)
        Me.btnBuyNow.Name = "btnBuyNow"
        Me.btnBuyNow.Size = New System.Drawing.Size(150, 23)
        Me.btnBuyNow.TabIndex = 20
        Me.btnBuyNow.Text = "Buy Now"
        Me.btnBuyNow.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(310, 163)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "PostDate"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(310, 72)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 22
        Me.Button2.Text = "Phone Home"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'btnDeactivate
        '
        Me.btnDeactivate.Location = New System.Drawing.Point(172, 385)
        Me.btnDeactivate.Name = "btnDeactivate"
        Me.btnDeactivate.Size = New System.Drawing.Size(150, 23)
        Me.btnDeactivate.TabIndex = 23
        Me.btnDeactivate.Text = "Deactivate"
        Me.btnDeactivate.UseVisualStyleBackColor = True
        Me.btnDeactivate.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(336, 356)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 24
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnActivateManually
        '
        Me.btnActivateManually.Location = New System.Drawing.Point(8, 385)
        Me.btnActivateManually.Name = "btnActivateManually"
        Me.btnActivateManually.Size = New System.Drawing.Size(150, 23)
        Me.btnActivateManually.TabIndex = 25
        Me.btnActivateManually.Text = "Activate Manually"
        '
        'lblDaysLeft
        '
        Me.lblDaysLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDaysLeft.ForeColor = System.Drawing.Color.Red
        Me.lblDaysLeft.Location = New System.Drawing.Point(1, 0)
        Me.lblDaysLeft.Name = "lblDaysLeft"
        Me.lblDaysLeft.Size = New System.Drawing.Size(95, 120)
        Me.lblDaysLeft.TabIndex = 26
        Me.lblDaysLeft.Text = "14 Days Left"
        Me.lblDaysLeft.Visible = False
        '
        'frmAboutMEXL
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 414)
        Me.Controls.Add(Me.lblDaysLeft)
        Me.Controls.Add(Me.btnActivateManually)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnDeactivate)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnBuyNow)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.linkBook)
        Me.Controls.Add(Me.lblTop)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnActivateOnline)
        Me.Controls.Add(Me.txtAboutDolphin)
        Me.Controls.Add(Me.txtAboutOS)
        Me.Controls.Add(Me.LinkEmail)
        Me.Controls.Add(Me.LinkURL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAboutMEXL"
        Me.Text = "About Marketing Engineering for Excel"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LinkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkURL As System.Windows.Forms.LinkLabel
    Friend WithEvents btnActivateOnline As System.Windows.Forms.Button
    Friend WithEvents txtAboutDolphin As System.Windows.Forms.TextBox
    Friend WithEvents txtAboutOS As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents linkBook As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnBuyNow As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnDeactivate As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnActivateManually As System.Windows.Forms.Button
    Friend WithEvents lblDaysLeft As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
