<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SWKfrmActivateManually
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SWKfrmActivateManually))
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.grpCredentials = New System.Windows.Forms.GroupBox()
        Me.txtActivationCode = New System.Windows.Forms.TextBox()
        Me.lblActivationCode = New System.Windows.Forms.Label()
        Me.lnkActivationUrl = New System.Windows.Forms.LinkLabel()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.txtLicenseID = New System.Windows.Forms.TextBox()
        Me.lblLicenseID = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpCredentials.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(253, 241)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(75, 23)
        Me.btnActivate.TabIndex = 21
        Me.btnActivate.Text = "&Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'grpCredentials
        '
        Me.grpCredentials.Controls.Add(Me.txtActivationCode)
        Me.grpCredentials.Controls.Add(Me.lblActivationCode)
        Me.grpCredentials.Controls.Add(Me.lnkActivationUrl)
        Me.grpCredentials.Controls.Add(Me.lblInstructions)
        Me.grpCredentials.Controls.Add(Me.txtLicenseID)
        Me.grpCredentials.Controls.Add(Me.lblLicenseID)
        Me.grpCredentials.Location = New System.Drawing.Point(8, 8)
        Me.grpCredentials.Name = "grpCredentials"
        Me.grpCredentials.Size = New System.Drawing.Size(401, 227)
        Me.grpCredentials.TabIndex = 23
        Me.grpCredentials.TabStop = False
        '
        'txtActivationCode
        '
        Me.txtActivationCode.Location = New System.Drawing.Point(112, 128)
        Me.txtActivationCode.Multiline = True
        Me.txtActivationCode.Name = "txtActivationCode"
        Me.txtActivationCode.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActivationCode.Size = New System.Drawing.Size(277, 88)
        Me.txtActivationCode.TabIndex = 1
        '
        'lblActivationCode
        '
        Me.lblActivationCode.AutoSize = True
        Me.lblActivationCode.Location = New System.Drawing.Point(19, 131)
        Me.lblActivationCode.Name = "lblActivationCode"
        Me.lblActivationCode.Size = New System.Drawing.Size(87, 13)
        Me.lblActivationCode.TabIndex = 8
        Me.lblActivationCode.Text = "Activation Code:"
        '
        'lnkActivationUrl
        '
        Me.lnkActivationUrl.Location = New System.Drawing.Point(6, 72)
        Me.lnkActivationUrl.Name = "lnkActivationUrl"
        Me.lnkActivationUrl.Size = New System.Drawing.Size(389, 18)
        Me.lnkActivationUrl.TabIndex = 11
        Me.lnkActivationUrl.TabStop = True
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(6, 16)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(389, 54)
        Me.lblInstructions.TabIndex = 10
        Me.lblInstructions.Text = resources.GetString("lblInstructions.Text")
        '
        'txtLicenseID
        '
        Me.txtLicenseID.Location = New System.Drawing.Point(112, 100)
        Me.txtLicenseID.MaxLength = 10
        Me.txtLicenseID.Name = "txtLicenseID"
        Me.txtLicenseID.Size = New System.Drawing.Size(129, 20)
        Me.txtLicenseID.TabIndex = 0
        '
        'lblLicenseID
        '
        Me.lblLicenseID.AutoSize = True
        Me.lblLicenseID.Location = New System.Drawing.Point(45, 103)
        Me.lblLicenseID.Name = "lblLicenseID"
        Me.lblLicenseID.Size = New System.Drawing.Size(61, 13)
        Me.lblLicenseID.TabIndex = 6
        Me.lblLicenseID.Text = "License ID:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(334, 241)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'SWKfrmActivateManually
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 273)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.grpCredentials)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SWKfrmActivateManually"
        Me.Text = "Activate Manually"
        Me.grpCredentials.ResumeLayout(False)
        Me.grpCredentials.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents grpCredentials As System.Windows.Forms.GroupBox
    Friend WithEvents txtActivationCode As System.Windows.Forms.TextBox
    Friend WithEvents lblActivationCode As System.Windows.Forms.Label
    Friend WithEvents lnkActivationUrl As System.Windows.Forms.LinkLabel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents txtLicenseID As System.Windows.Forms.TextBox
    Friend WithEvents lblLicenseID As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
