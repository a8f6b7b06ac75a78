<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReAllocInteractiveTemplateOptions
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
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents SelectOptions As ME4XL.usrRAOptions
    Friend WithEvents SelectSegments As ME4XL.usrRASegments
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents SelectCostsMargins As ME4XL.usrRACostsMargins

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReAllocInteractiveTemplateOptions))
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.SelectCostsMargins = New ME4XL.usrRACostsMargins()
        Me.SelectOptions = New ME4XL.usrRAOptions()
        Me.SelectSegments = New ME4XL.usrRASegments()
        Me.SuspendLayout()
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(128, 396)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(80, 24)
        Me.btnPrevious.TabIndex = 2
        Me.btnPrevious.Text = "< &Previous"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(40, 396)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(216, 396)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "&Next >"
        '
        'SelectCostsMargins
        '
        Me.SelectCostsMargins.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider4Me.SetHelpNavigator(Me.SelectCostsMargins, System.Windows.Forms.HelpNavigator.Topic)
        Me.SelectCostsMargins.Location = New System.Drawing.Point(0, 0)
        Me.SelectCostsMargins.Name = "SelectCostsMargins"
        Me.HelpProvider4Me.SetShowHelp(Me.SelectCostsMargins, True)
        Me.SelectCostsMargins.Size = New System.Drawing.Size(304, 390)
        Me.SelectCostsMargins.TabIndex = 33
        Me.SelectCostsMargins.Visible = False
        '
        'SelectOptions
        '
        Me.SelectOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectOptions.Location = New System.Drawing.Point(0, 0)
        Me.SelectOptions.Name = "SelectOptions"
        Me.SelectOptions.Size = New System.Drawing.Size(306, 432)
        Me.SelectOptions.TabIndex = 0
        '
        'SelectSegments
        '
        Me.SelectSegments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectSegments.Location = New System.Drawing.Point(0, 0)
        Me.SelectSegments.Name = "SelectSegments"
        Me.SelectSegments.Size = New System.Drawing.Size(306, 432)
        Me.SelectSegments.TabIndex = 32
        Me.SelectSegments.Visible = False
        '
        'frmReAllocInteractiveTemplateOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(306, 432)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.SelectCostsMargins)
        Me.Controls.Add(Me.SelectOptions)
        Me.Controls.Add(Me.SelectSegments)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator\Entering_Base_Scenario")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReAllocInteractiveTemplateOptions"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resource Allocation"
        Me.ResumeLayout(False)

    End Sub

End Class
