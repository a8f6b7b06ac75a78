<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataScreeningSelectTask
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

    Friend WithEvents rdListwiseDel As System.Windows.Forms.RadioButton
    Friend WithEvents rdAvg As System.Windows.Forms.RadioButton
    Friend WithEvents rdMedian As System.Windows.Forms.RadioButton
    Friend WithEvents rdReg As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents NumDelThreshold As System.Windows.Forms.NumericUpDown
	Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents labelFixedRows As System.Windows.Forms.Label
	Friend WithEvents txtExplanation As System.Windows.Forms.TextBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataScreeningSelectTask))
		Me.rdListwiseDel = New System.Windows.Forms.RadioButton
		Me.rdAvg = New System.Windows.Forms.RadioButton
		Me.rdMedian = New System.Windows.Forms.RadioButton
		Me.rdReg = New System.Windows.Forms.RadioButton
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.NumDelThreshold = New System.Windows.Forms.NumericUpDown
		Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtExplanation = New System.Windows.Forms.TextBox
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.labelFixedRows = New System.Windows.Forms.Label
		CType(Me.NumDelThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'rdListwiseDel
		'
		Me.rdListwiseDel.Checked = True
		Me.rdListwiseDel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.HelpProvider4Me.SetHelpString(Me.rdListwiseDel, "")
		Me.rdListwiseDel.Location = New System.Drawing.Point(8, 68)
		Me.rdListwiseDel.Name = "rdListwiseDel"
		Me.HelpProvider4Me.SetShowHelp(Me.rdListwiseDel, False)
		Me.rdListwiseDel.Size = New System.Drawing.Size(152, 20)
		Me.rdListwiseDel.TabIndex = 0
		Me.rdListwiseDel.TabStop = True
		Me.rdListwiseDel.Text = "Listwise Deletion (%)"
		Me.ToolTip1.SetToolTip(Me.rdListwiseDel, "Removes rows that are missing more than (%) of values")
		'
		'rdAvg
		'
		Me.rdAvg.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.HelpProvider4Me.SetHelpString(Me.rdAvg, "")
		Me.rdAvg.Location = New System.Drawing.Point(8, 96)
		Me.rdAvg.Name = "rdAvg"
		Me.HelpProvider4Me.SetShowHelp(Me.rdAvg, False)
		Me.rdAvg.Size = New System.Drawing.Size(228, 20)
		Me.rdAvg.TabIndex = 2
		Me.rdAvg.Text = "Average"
		Me.ToolTip1.SetToolTip(Me.rdAvg, "Replaces missing values with each column average")
		'
		'rdMedian
		'
		Me.rdMedian.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.HelpProvider4Me.SetHelpString(Me.rdMedian, "")
		Me.rdMedian.Location = New System.Drawing.Point(8, 124)
		Me.rdMedian.Name = "rdMedian"
		Me.HelpProvider4Me.SetShowHelp(Me.rdMedian, False)
		Me.rdMedian.Size = New System.Drawing.Size(228, 20)
		Me.rdMedian.TabIndex = 3
		Me.rdMedian.Text = "Median"
		Me.ToolTip1.SetToolTip(Me.rdMedian, "Replaces missing values with each column median")
		'
		'rdReg
		'
		Me.rdReg.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.HelpProvider4Me.SetHelpString(Me.rdReg, "")
		Me.rdReg.Location = New System.Drawing.Point(8, 152)
		Me.rdReg.Name = "rdReg"
		Me.HelpProvider4Me.SetShowHelp(Me.rdReg, False)
		Me.rdReg.Size = New System.Drawing.Size(228, 20)
		Me.rdReg.TabIndex = 4
		Me.rdReg.Text = "Regression"
		Me.ToolTip1.SetToolTip(Me.rdReg, "Replaces missing values with values imputed by remaining data")
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(168, 300)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.Text = "Cancel"
		'
		'cmdOK
		'
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(28, 300)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(75, 23)
		Me.cmdOK.TabIndex = 5
		Me.cmdOK.Text = "OK"
		'
		'NumDelThreshold
		'
		Me.HelpProvider4Me.SetHelpString(Me.NumDelThreshold, "")
		Me.NumDelThreshold.Increment = New Decimal(New Integer() {5, 0, 0, 0})
		Me.NumDelThreshold.Location = New System.Drawing.Point(200, 67)
		Me.NumDelThreshold.Name = "NumDelThreshold"
		Me.HelpProvider4Me.SetShowHelp(Me.NumDelThreshold, False)
		Me.NumDelThreshold.Size = New System.Drawing.Size(48, 20)
		Me.NumDelThreshold.TabIndex = 7
		Me.ToolTip1.SetToolTip(Me.NumDelThreshold, "In Listwise Deletion, the percentage of missing cells that triggers a row to be d" & _
				"eleted.")
		Me.NumDelThreshold.Value = New Decimal(New Integer() {15, 0, 0, 0})
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(240, 56)
		Me.Label1.TabIndex = 8
		Me.Label1.Text = "The data selected is incomplete.  Please choose an option to automatically fix th" & _
			"is, or Cancel to return to the data."
		'
		'txtExplanation
		'
		Me.txtExplanation.Location = New System.Drawing.Point(8, 184)
		Me.txtExplanation.Multiline = True
		Me.txtExplanation.Name = "txtExplanation"
		Me.txtExplanation.ReadOnly = True
		Me.txtExplanation.Size = New System.Drawing.Size(240, 112)
		Me.txtExplanation.TabIndex = 9
		Me.txtExplanation.Text = "Deletes rows missing more than a certain percentage of fields/columns."
		'
		'labelFixedRows
		'
		Me.labelFixedRows.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.labelFixedRows.Location = New System.Drawing.Point(132, 91)
		Me.labelFixedRows.Name = "labelFixedRows"
		Me.labelFixedRows.Size = New System.Drawing.Size(116, 58)
		Me.labelFixedRows.TabIndex = 10
		Me.labelFixedRows.Text = "deleting 12 of 1000 incomplete rows"
		Me.labelFixedRows.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'frmDataScreeningSelectTask
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(254, 335)
		Me.Controls.Add(Me.labelFixedRows)
		Me.Controls.Add(Me.txtExplanation)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.NumDelThreshold)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.rdReg)
		Me.Controls.Add(Me.rdMedian)
		Me.Controls.Add(Me.rdAvg)
		Me.Controls.Add(Me.rdListwiseDel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.HelpButton = True
		Me.HelpProvider4Me.SetHelpKeyword(Me, "Appendix-MVDS/Imputing_Missing_Values.htm")
		Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectTask"
		Me.HelpProvider4Me.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Select Task"
		CType(Me.NumDelThreshold, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
