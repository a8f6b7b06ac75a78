<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SWKfrmActivateOnline
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SWKfrmActivateOnline))
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.grpCredentials = New System.Windows.Forms.GroupBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblInstallationName = New System.Windows.Forms.Label()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.MaskedTextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtLicenseID = New System.Windows.Forms.TextBox()
        Me.lblLicenseID = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpCredentials.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(253, 181)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(75, 23)
        Me.btnActivate.TabIndex = 21
        Me.btnActivate.Text = "&Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'grpCredentials
        '
        Me.grpCredentials.Controls.Add(Me.txtEmail)
        Me.grpCredentials.Controls.Add(Me.lblInstallationName)
        Me.grpCredentials.Controls.Add(Me.lblInstructions)
        Me.grpCredentials.Controls.Add(Me.txtPassword)
        Me.grpCredentials.Controls.Add(Me.lblPassword)
        Me.grpCredentials.Controls.Add(Me.txtLicenseID)
        Me.grpCredentials.Controls.Add(Me.lblLicenseID)
        Me.grpCredentials.Location = New System.Drawing.Point(8, 8)
        Me.grpCredentials.Name = "grpCredentials"
        Me.grpCredentials.Size = New System.Drawing.Size(401, 167)
        Me.grpCredentials.TabIndex = 23
        Me.grpCredentials.TabStop = False
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(112, 134)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(129, 20)
        Me.txtEmail.TabIndex = 17
        '
        'lblInstallationName
        '
        Me.lblInstallationName.AutoSize = True
        Me.lblInstallationName.Location = New System.Drawing.Point(30, 137)
        Me.lblInstallationName.Name = "lblInstallationName"
        Me.lblInstallationName.Size = New System.Drawing.Size(76, 13)
        Me.lblInstallationName.TabIndex = 15
        Me.lblInstallationName.Text = "Email Address:"
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(6, 16)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(389, 54)
        Me.lblInstructions.TabIndex = 10
        Me.lblInstructions.Text = resources.GetString("lblInstructions.Text")
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(112, 108)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(129, 20)
        Me.txtPassword.TabIndex = 1
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(50, 111)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 8
        Me.lblPassword.Text = "Password:"
        '
        'txtLicenseID
        '
        Me.txtLicenseID.Location = New System.Drawing.Point(112, 81)
        Me.txtLicenseID.MaxLength = 10
        Me.txtLicenseID.Name = "txtLicenseID"
        Me.txtLicenseID.Size = New System.Drawing.Size(129, 20)
        Me.txtLicenseID.TabIndex = 0
        '
        'lblLicenseID
        '
        Me.lblLicenseID.AutoSize = True
        Me.lblLicenseID.Location = New System.Drawing.Point(45, 85)
        Me.lblLicenseID.Name = "lblLicenseID"
        Me.lblLicenseID.Size = New System.Drawing.Size(61, 13)
        Me.lblLicenseID.TabIndex = 6
        Me.lblLicenseID.Text = "License ID:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(334, 181)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SWKfrmActivateOnline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 213)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.grpCredentials)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SWKfrmActivateOnline"
        Me.Text = "Activate Online"
        Me.grpCredentials.ResumeLayout(False)
        Me.grpCredentials.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents grpCredentials As System.Windows.Forms.GroupBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblInstallationName As System.Windows.Forms.Label
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtLicenseID As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseID As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
