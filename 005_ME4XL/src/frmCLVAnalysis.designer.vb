Partial Class frmCLVAnalysis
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

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_Next As System.Windows.Forms.Button
    Friend WithEvents num_DiscFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Periods As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_SaveChoice As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkNoPeriod1Discount As System.Windows.Forms.CheckBox
    Friend WithEvents rbContractional As System.Windows.Forms.RadioButton
    Friend WithEvents rbTransactional As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCLVAnalysis))
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.cmd_Next = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkNoPeriod1Discount = New System.Windows.Forms.CheckBox
        Me.num_DiscFactor = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.num_Periods = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbContractional = New System.Windows.Forms.RadioButton
        Me.rbTransactional = New System.Windows.Forms.RadioButton
        Me.chk_SaveChoice = New System.Windows.Forms.CheckBox
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.num_DiscFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Periods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(128, 376)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 24
        Me.cmd_Cancel.Text = "Cancel"
        '
        'cmd_Next
        '
        Me.cmd_Next.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_Next.Location = New System.Drawing.Point(216, 376)
        Me.cmd_Next.Name = "cmd_Next"
        Me.cmd_Next.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Next.TabIndex = 23
        Me.cmd_Next.Text = "&Next >"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Please select the options to run your customer lifetime value analysis."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNoPeriod1Discount)
        Me.GroupBox1.Controls.Add(Me.num_DiscFactor)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.num_Periods)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 116)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkNoPeriod1Discount
        '
        Me.chkNoPeriod1Discount.AutoSize = True
        Me.chkNoPeriod1Discount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoPeriod1Discount.Location = New System.Drawing.Point(19, 90)
        Me.chkNoPeriod1Discount.Name = "chkNoPeriod1Discount"
        Me.chkNoPeriod1Discount.Size = New System.Drawing.Size(213, 17)
        Me.chkNoPeriod1Discount.TabIndex = 47
        Me.chkNoPeriod1Discount.Text = "Do not apply discount factor to Period 1"
        Me.chkNoPeriod1Discount.UseVisualStyleBackColor = True
        '
        'num_DiscFactor
        '
        Me.num_DiscFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_DiscFactor.Location = New System.Drawing.Point(224, 64)
        Me.num_DiscFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_DiscFactor.Name = "num_DiscFactor"
        Me.num_DiscFactor.Size = New System.Drawing.Size(48, 20)
        Me.num_DiscFactor.TabIndex = 46
        Me.num_DiscFactor.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Discount factor (%)"
        '
        'num_Periods
        '
        Me.num_Periods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Periods.Location = New System.Drawing.Point(224, 32)
        Me.num_Periods.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Periods.Name = "num_Periods"
        Me.num_Periods.Size = New System.Drawing.Size(48, 20)
        Me.num_Periods.TabIndex = 44
        Me.num_Periods.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of periods"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbContractional)
        Me.GroupBox3.Controls.Add(Me.rbTransactional)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 179)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 72)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Setting"
        '
        'rbContractional
        '
        Me.rbContractional.AutoSize = True
        Me.rbContractional.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbContractional.Location = New System.Drawing.Point(19, 42)
        Me.rbContractional.Name = "rbContractional"
        Me.rbContractional.Size = New System.Drawing.Size(79, 17)
        Me.rbContractional.TabIndex = 1
        Me.rbContractional.TabStop = True
        Me.rbContractional.Text = "Contractual"
        Me.rbContractional.UseVisualStyleBackColor = True
        '
        'rbTransactional
        '
        Me.rbTransactional.AutoSize = True
        Me.rbTransactional.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTransactional.Location = New System.Drawing.Point(19, 19)
        Me.rbTransactional.Name = "rbTransactional"
        Me.rbTransactional.Size = New System.Drawing.Size(89, 17)
        Me.rbTransactional.TabIndex = 0
        Me.rbTransactional.TabStop = True
        Me.rbTransactional.Text = "Transactional"
        Me.rbTransactional.UseVisualStyleBackColor = True
        '
        'chk_SaveChoice
        '
        Me.chk_SaveChoice.Location = New System.Drawing.Point(8, 344)
        Me.chk_SaveChoice.Name = "chk_SaveChoice"
        Me.chk_SaveChoice.Size = New System.Drawing.Size(288, 24)
        Me.chk_SaveChoice.TabIndex = 39
        Me.chk_SaveChoice.Text = "Save choices in current spreadsheet"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 260)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 72)
        Me.GroupBox2.TabIndex = 31
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Next Steps"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(16, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(264, 32)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Next, you will be asked to select Cell Ranges for the Segment Description and Tr" & _
            "ansition Matrix."
        '
        'frmCLVAnalysis
        '
        Me.AcceptButton = Me.cmd_Next
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chk_SaveChoice)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_Next)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "CLV\Running_Analysis\Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCLVAnalysis"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Customer Lifetime Value "
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.num_DiscFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Periods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
