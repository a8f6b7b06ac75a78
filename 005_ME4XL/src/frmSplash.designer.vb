Partial Class frmSplash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents LinkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents checkExpired As System.Windows.Forms.CheckBox
    Friend WithEvents btnOnline As System.Windows.Forms.Button
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents linkWebsite As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents linkCorporate As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.lblText = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.checkExpired = New System.Windows.Forms.CheckBox()
        Me.LinkEmail = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnOnline = New System.Windows.Forms.Button()
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.linkWebsite = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.linkCorporate = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(104, 8)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(291, 71)
        Me.lblText.TabIndex = 1
        '
        'lblDays
        '
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblDays.Location = New System.Drawing.Point(104, 238)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(280, 23)
        Me.lblDays.TabIndex = 3
        Me.lblDays.Text = "Try software "
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(107, 212)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(213, 23)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Close"
        '
        'checkExpired
        '
        Me.checkExpired.Location = New System.Drawing.Point(107, 253)
        Me.checkExpired.Name = "checkExpired"
        Me.checkExpired.Size = New System.Drawing.Size(288, 24)
        Me.checkExpired.TabIndex = 6
        Me.checkExpired.Text = "Don't show me this again until the software expires."
        '
        'LinkEmail
        '
        Me.LinkEmail.LinkArea = New System.Windows.Forms.LinkArea(41, 21)
        Me.LinkEmail.Location = New System.Drawing.Point(107, 287)
        Me.LinkEmail.Name = "LinkEmail"
        Me.LinkEmail.Size = New System.Drawing.Size(221, 28)
        Me.LinkEmail.TabIndex = 8
        Me.LinkEmail.TabStop = True
        Me.LinkEmail.Text = "For more information, please email us at sales@vendors.example"
        Me.LinkEmail.UseCompatibleTextRendering = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(96, 328)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'btnOnline
        '
        Me.btnOnline.Location = New System.Drawing.Point(107, 74)
        Me.btnOnline.Name = "btnOnline"
        Me.btnOnline.Size = New System.Drawing.Size(213, 32)
        Me.btnOnline.TabIndex = 10
        Me.btnOnline.Text = "Purchase Online"
        Me.btnOnline.UseVisualStyleBackColor = True
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(107, 139)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(213, 32)
        Me.btnActivate.TabIndex = 11
        Me.btnActivate.Text = "Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'linkWebsite
        '
        Me.linkWebsite.AutoSize = True
        Me.linkWebsite.BackColor = System.Drawing.Color.Transparent
        Me.linkWebsite.Location = New System.Drawing.Point(320, 300)
        Me.linkWebsite.Name = "linkWebsite"
        Me.linkWebsite.Size = New System.Drawing.Size(75, 13)
        Me.linkWebsite.TabIndex = 14
        Me.linkWebsite.TabStop = True
        Me.linkWebsite.Text = "Go to Website"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(104, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(218, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Open my browser to the online ordering page"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.Location = New System.Drawing.Point(104, 165)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(218, 44)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "I have already purchased or was supplied a License ID and password and would like " & _
            "to activate the software"
        '
        'linkCorporate
        '
        Me.linkCorporate.LinkArea = New System.Windows.Forms.LinkArea(101, 21)
        Me.linkCorporate.Location = New System.Drawing.Point(105, 257)
        Me.linkCorporate.Name = "linkCorporate"
        Me.linkCorporate.Size = New System.Drawing.Size(213, 71)
        Me.linkCorporate.TabIndex = 18
        Me.linkCorporate.TabStop = True
        Me.linkCorporate.Text = "The demonstration period has expired.  If you would like to extend this period, p" & _
            "lease contact us at sales@vendors.example from your corporate email address."
        Me.linkCorporate.UseCompatibleTextRendering = True
        '
        'frmSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(404, 324)
        Me.ControlBox = False
        Me.Controls.Add(Me.linkCorporate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.linkWebsite)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnOnline)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LinkEmail)
        Me.Controls.Add(Me.checkExpired)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lblDays)
        Me.Controls.Add(Me.lblText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplash"
        Me.Text = "Marketing Engineering For Excel"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
