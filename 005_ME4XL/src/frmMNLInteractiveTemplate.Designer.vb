<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMNLInteractiveTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents cmd_Prev As System.Windows.Forms.Button
    Friend WithEvents cmd_Next As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents selOptions As ME4XL.usrMNLTemplateOptions
    Friend WithEvents SelAlternative As ME4XL.usrMNLTemplateAlternatives
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMNLInteractiveTemplate))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.selOptions = New ME4XL.usrMNLTemplateOptions
        Me.SelAlternative = New ME4XL.usrMNLTemplateAlternatives
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.cmd_Prev = New System.Windows.Forms.Button
        Me.cmd_Next = New System.Windows.Forms.Button
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.selOptions)
        Me.pnlTop.Controls.Add(Me.SelAlternative)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(304, 432)
        Me.pnlTop.TabIndex = 0
        '
        'selOptions
        '
        Me.selOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.selOptions.Location = New System.Drawing.Point(0, 0)
        Me.selOptions.Name = "selOptions"
        Me.selOptions.Size = New System.Drawing.Size(304, 432)
        Me.selOptions.TabIndex = 0
        Me.selOptions.Visible = False
        '
        'SelAlternative
        '
        Me.SelAlternative.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelAlternative.Location = New System.Drawing.Point(0, 0)
        Me.SelAlternative.Name = "SelAlternative"
        Me.SelAlternative.Size = New System.Drawing.Size(304, 432)
        Me.SelAlternative.TabIndex = 1
        Me.SelAlternative.Visible = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.cmd_Prev)
        Me.pnlBottom.Controls.Add(Me.cmd_Next)
        Me.pnlBottom.Controls.Add(Me.cmd_Cancel)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 432)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(304, 40)
        Me.pnlBottom.TabIndex = 0
        '
        'cmd_Prev
        '
        Me.cmd_Prev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_Prev.Enabled = False
        Me.cmd_Prev.Location = New System.Drawing.Point(128, 8)
        Me.cmd_Prev.Name = "cmd_Prev"
        Me.cmd_Prev.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Prev.TabIndex = 1
        Me.cmd_Prev.Text = "< &Previous"
        '
        'cmd_Next
        '
        Me.cmd_Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_Next.Location = New System.Drawing.Point(216, 8)
        Me.cmd_Next.Name = "cmd_Next"
        Me.cmd_Next.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Next.TabIndex = 0
        Me.cmd_Next.Text = "&Next >"
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(40, 8)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 2
        Me.cmd_Cancel.Text = "Cancel"
        '
        'frmMNLInteractiveTemplate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(304, 472)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Create_Multinomial_Logit_Analysis_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMNLInteractiveTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Customer Choice Template"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
