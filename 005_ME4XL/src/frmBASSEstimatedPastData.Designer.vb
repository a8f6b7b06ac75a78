<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBASSEstimatedPastData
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

    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents chkGeneralizedBassModel As System.Windows.Forms.CheckBox
    Private WithEvents chkDignosticWb As System.Windows.Forms.CheckBox
    Private WithEvents lblTitle As System.Windows.Forms.Label
    Private WithEvents lblNextSteps As System.Windows.Forms.Label
    Private WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Private WithEvents btnCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBASSEstimatedPastData))
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.chkGeneralizedBassModel = New System.Windows.Forms.CheckBox
		Me.lblTitle = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.chkDignosticWb = New System.Windows.Forms.CheckBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.lblNextSteps = New System.Windows.Forms.Label
		Me.btnNext = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.chkGeneralizedBassModel)
		Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox2.Location = New System.Drawing.Point(8, 128)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(288, 56)
		Me.GroupBox2.TabIndex = 38
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Generalized Bass Model"
		'
		'chkGeneralizedBassModel
		'
		Me.chkGeneralizedBassModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkGeneralizedBassModel.Location = New System.Drawing.Point(16, 24)
		Me.chkGeneralizedBassModel.Name = "chkGeneralizedBassModel"
		Me.chkGeneralizedBassModel.Size = New System.Drawing.Size(264, 24)
		Me.chkGeneralizedBassModel.TabIndex = 11
		Me.chkGeneralizedBassModel.Text = "Generalized Bass Model"
		'
		'lblTitle
		'
		Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.Location = New System.Drawing.Point(8, 8)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(288, 32)
		Me.lblTitle.TabIndex = 37
		Me.lblTitle.Text = "Please select the options to generate a template for your Bass analysis."
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkDignosticWb)
		Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(288, 56)
		Me.GroupBox1.TabIndex = 44
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Option"
		'
		'chkDignosticWb
		'
		Me.chkDignosticWb.Checked = True
		Me.chkDignosticWb.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkDignosticWb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDignosticWb.Location = New System.Drawing.Point(16, 24)
		Me.chkDignosticWb.Name = "chkDignosticWb"
		Me.chkDignosticWb.Size = New System.Drawing.Size(264, 24)
		Me.chkDignosticWb.TabIndex = 0
		Me.chkDignosticWb.Text = "Generate a Diagnostic Workbook"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.lblNextSteps)
		Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox3.Location = New System.Drawing.Point(8, 192)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(288, 88)
		Me.GroupBox3.TabIndex = 53
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Next Steps"
		'
		'lblNextSteps
		'
		Me.lblNextSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNextSteps.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNextSteps.Location = New System.Drawing.Point(16, 32)
		Me.lblNextSteps.Name = "lblNextSteps"
		Me.lblNextSteps.Size = New System.Drawing.Size(264, 48)
		Me.lblNextSteps.TabIndex = 28
		Me.lblNextSteps.Text = "Next, you will be asked to select Cell Ranges for the Bass parameters, past data " & _
		"used to fit the model, and to copy the selected p/q solution."
		'
		'btnNext
		'
		Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnNext.Location = New System.Drawing.Point(216, 376)
		Me.btnNext.Name = "btnNext"
		Me.btnNext.Size = New System.Drawing.Size(80, 24)
		Me.btnNext.TabIndex = 54
		Me.btnNext.Text = "&Next >"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(128, 376)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 24)
		Me.btnCancel.TabIndex = 55
		Me.btnCancel.Text = "Cancel"
		'
		'frmBASSEstimatedPastData
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(306, 412)
		Me.Controls.Add(Me.btnNext)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.lblTitle)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.HelpButton = True
		Me.HelpProvider4Me.SetHelpKeyword(Me, "Bass\Estimating_Parameters_from_Past_Data.htm")
		Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBASSEstimatedPastData"
		Me.HelpProvider4Me.SetShowHelp(Me, True)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Bass"
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
