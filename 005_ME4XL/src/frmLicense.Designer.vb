<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicense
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicense))
    Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
    Me.btnAuthorize = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.cbProxy = New System.Windows.Forms.CheckBox
    Me.txtLicense = New System.Windows.Forms.TextBox
    Me.txtPassword = New System.Windows.Forms.TextBox
    Me.lblLicense = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.lblProxy = New System.Windows.Forms.Label
    Me.txtProxy = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'btnAuthorize
    '
    Me.btnAuthorize.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnAuthorize.Location = New System.Drawing.Point(170, 209)
    Me.btnAuthorize.Name = "btnAuthorize"
    Me.btnAuthorize.Size = New System.Drawing.Size(75, 23)
    Me.btnAuthorize.TabIndex = 0
    Me.btnAuthorize.Text = "Activate"
    Me.btnAuthorize.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(251, 209)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 1
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'cbProxy
    '
    Me.cbProxy.AutoSize = True
    Me.cbProxy.Location = New System.Drawing.Point(15, 138)
    Me.cbProxy.Name = "cbProxy"
    Me.cbProxy.Size = New System.Drawing.Size(108, 17)
    Me.cbProxy.TabIndex = 2
    Me.cbProxy.Text = "Use Proxy Server"
    Me.cbProxy.UseVisualStyleBackColor = True
    '
    'txtLicense
    '
    Me.txtLicense.Location = New System.Drawing.Point(76, 43)
    Me.txtLicense.Name = "txtLicense"
    Me.txtLicense.Size = New System.Drawing.Size(125, 20)
    Me.txtLicense.TabIndex = 3
    '
    'txtPassword
    '
    Me.txtPassword.Location = New System.Drawing.Point(76, 69)
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.Size = New System.Drawing.Size(125, 20)
    Me.txtPassword.TabIndex = 4
    '
    'lblLicense
    '
    Me.lblLicense.AutoSize = True
    Me.lblLicense.Location = New System.Drawing.Point(7, 46)
    Me.lblLicense.Name = "lblLicense"
    Me.lblLicense.Size = New System.Drawing.Size(58, 13)
    Me.lblLicense.TabIndex = 5
    Me.lblLicense.Text = "License ID"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(7, 72)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(53, 13)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "Password"
    '
    'lblProxy
    '
    Me.lblProxy.AutoSize = True
    Me.lblProxy.Enabled = False
    Me.lblProxy.Location = New System.Drawing.Point(12, 167)
    Me.lblProxy.Name = "lblProxy"
    Me.lblProxy.Size = New System.Drawing.Size(262, 13)
    Me.lblProxy.TabIndex = 7
    Me.lblProxy.Text = "Proxy Server and Port (e.g., ""proxy.company.com:80"")"
    '
    'txtProxy
    '
    Me.txtProxy.Enabled = False
    Me.txtProxy.Location = New System.Drawing.Point(15, 183)
    Me.txtProxy.Name = "txtProxy"
    Me.txtProxy.Size = New System.Drawing.Size(311, 20)
    Me.txtProxy.TabIndex = 8
    '
    'frmLicense
    '
    Me.AcceptButton = Me.btnAuthorize
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(338, 242)
    Me.Controls.Add(Me.txtProxy)
    Me.Controls.Add(Me.lblProxy)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.lblLicense)
    Me.Controls.Add(Me.txtPassword)
    Me.Controls.Add(Me.txtLicense)
    Me.Controls.Add(Me.cbProxy)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnAuthorize)
    Me.HelpButton = True
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmLicense"
    Me.HelpProvider4Me.SetShowHelp(Me, False)
    Me.Text = "Activate Software"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
  Friend WithEvents btnAuthorize As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents cbProxy As System.Windows.Forms.CheckBox
  Friend WithEvents txtLicense As System.Windows.Forms.TextBox
  Friend WithEvents txtPassword As System.Windows.Forms.TextBox
  Friend WithEvents lblLicense As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents lblProxy As System.Windows.Forms.Label
  Friend WithEvents txtProxy As System.Windows.Forms.TextBox
End Class
