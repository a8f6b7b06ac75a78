<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRAAnalysis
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRAAnalysis))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblNextSteps = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkSaveChoice = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbSensitivity = New System.Windows.Forms.CheckBox()
        Me.cbShadow = New System.Windows.Forms.CheckBox()
        Me.cbDiagBaseRec = New System.Windows.Forms.CheckBox()
        Me.cbDiagnostics = New System.Windows.Forms.CheckBox()
        Me.cbConstraints = New System.Windows.Forms.CheckBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblNextSteps)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 88)
        Me.GroupBox3.TabIndex = 50
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'lblNextSteps
        '
        Me.lblNextSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextSteps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNextSteps.Location = New System.Drawing.Point(16, 24)
        Me.lblNextSteps.Name = "lblNextSteps"
        Me.lblNextSteps.Size = New System.Drawing.Size(264, 56)
        Me.lblNextSteps.TabIndex = 28
        Me.lblNextSteps.Text = "Next, you will be asked to select Cell Ranges for Base Scenario, Recommended Scenario and Target Net Margins."
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(128, 376)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 49
        Me.btnCancel.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Please select the options to run your resource allocation analysis."
        '
        'chkSaveChoice
        '
        Me.chkSaveChoice.Location = New System.Drawing.Point(8, 344)
        Me.chkSaveChoice.Name = "chkSaveChoice"
        Me.chkSaveChoice.Size = New System.Drawing.Size(288, 24)
        Me.chkSaveChoice.TabIndex = 52
        Me.chkSaveChoice.Text = "Save choices in current spreadsheet"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbSensitivity)
        Me.GroupBox2.Controls.Add(Me.cbShadow)
        Me.GroupBox2.Controls.Add(Me.cbDiagBaseRec)
        Me.GroupBox2.Controls.Add(Me.cbDiagnostics)
        Me.GroupBox2.Controls.Add(Me.cbConstraints)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 152)
        Me.GroupBox2.TabIndex = 51
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Option"
        '
        'cbSensitivity
        '
        Me.cbSensitivity.Enabled = False
        Me.cbSensitivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSensitivity.Location = New System.Drawing.Point(32, 120)
        Me.cbSensitivity.Name = "cbSensitivity"
        Me.cbSensitivity.Size = New System.Drawing.Size(248, 24)
        Me.cbSensitivity.TabIndex = 7
        Me.cbSensitivity.Text = "Sensitivity Analysis"
        '
        'cbShadow
        '
        Me.cbShadow.Enabled = False
        Me.cbShadow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbShadow.Location = New System.Drawing.Point(32, 96)
        Me.cbShadow.Name = "cbShadow"
        Me.cbShadow.Size = New System.Drawing.Size(248, 24)
        Me.cbShadow.TabIndex = 6
        Me.cbShadow.Text = "Opportunity Costs"
        '
        'cbDiagBaseRec
        '
        Me.cbDiagBaseRec.Checked = True
        Me.cbDiagBaseRec.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDiagBaseRec.Enabled = False
        Me.cbDiagBaseRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbDiagBaseRec.Location = New System.Drawing.Point(32, 72)
        Me.cbDiagBaseRec.Name = "cbDiagBaseRec"
        Me.cbDiagBaseRec.Size = New System.Drawing.Size(248, 24)
        Me.cbDiagBaseRec.TabIndex = 5
        Me.cbDiagBaseRec.Text = "Base vs. Recommended Scenario Chart"
        '
        'cbDiagnostics
        '
        Me.cbDiagnostics.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbDiagnostics.Location = New System.Drawing.Point(16, 48)
        Me.cbDiagnostics.Name = "cbDiagnostics"
        Me.cbDiagnostics.Size = New System.Drawing.Size(264, 24)
        Me.cbDiagnostics.TabIndex = 4
        Me.cbDiagnostics.Text = "Generate a Diagnostic Workbook"
        '
        'cbConstraints
        '
        Me.cbConstraints.Checked = True
        Me.cbConstraints.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbConstraints.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbConstraints.Location = New System.Drawing.Point(16, 24)
        Me.cbConstraints.Name = "cbConstraints"
        Me.cbConstraints.Size = New System.Drawing.Size(264, 24)
        Me.cbConstraints.TabIndex = 3
        Me.cbConstraints.Text = "Impose Constraints"
        '
        'btnNext
        '
        Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNext.Location = New System.Drawing.Point(216, 376)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 47
        Me.btnNext.Text = "&Next >"
        '
        'frmRAAnalysis
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkSaveChoice)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator\Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRAAnalysis"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resource Allocation"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNextSteps As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkSaveChoice As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents cbConstraints As System.Windows.Forms.CheckBox
    Friend WithEvents cbDiagnostics As System.Windows.Forms.CheckBox
    Friend WithEvents cbDiagBaseRec As System.Windows.Forms.CheckBox
    Friend WithEvents cbShadow As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents cbSensitivity As System.Windows.Forms.CheckBox
End Class
