<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReAllocSimpleTemplate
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
    Friend WithEvents cmd_Previous As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents num_Segments As System.Windows.Forms.NumericUpDown
    Friend WithEvents dbEffort As System.Windows.Forms.GroupBox
    Friend WithEvents rbAbsoluteEffort As System.Windows.Forms.RadioButton
    Friend WithEvents rbRelativeEffort As System.Windows.Forms.RadioButton
    Friend WithEvents gbOutcome As System.Windows.Forms.GroupBox
    Friend WithEvents rbAbsoluteOutcome As System.Windows.Forms.RadioButton
    Friend WithEvents rbRelativeOutcome As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReAllocSimpleTemplate))
        Me.cmd_Previous = New System.Windows.Forms.Button
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.num_Segments = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.dbEffort = New System.Windows.Forms.GroupBox
        Me.rbAbsoluteEffort = New System.Windows.Forms.RadioButton
        Me.rbRelativeEffort = New System.Windows.Forms.RadioButton
        Me.gbOutcome = New System.Windows.Forms.GroupBox
        Me.rbAbsoluteOutcome = New System.Windows.Forms.RadioButton
        Me.rbRelativeOutcome = New System.Windows.Forms.RadioButton
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        CType(Me.num_Segments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dbEffort.SuspendLayout()
        Me.gbOutcome.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd_Previous
        '
        Me.cmd_Previous.Enabled = False
        Me.cmd_Previous.Location = New System.Drawing.Point(128, 376)
        Me.cmd_Previous.Name = "cmd_Previous"
        Me.cmd_Previous.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Previous.TabIndex = 23
        Me.cmd_Previous.Text = "< &Previous"
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(40, 376)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 22
        Me.cmd_Cancel.Text = "Cancel"
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_OK.Location = New System.Drawing.Point(216, 376)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(80, 24)
        Me.cmd_OK.TabIndex = 21
        Me.cmd_OK.Text = "&OK"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Please select the options to design a Resource Allocation Template."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.num_Segments)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 64)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'num_Segments
        '
        Me.num_Segments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Segments.Location = New System.Drawing.Point(224, 32)
        Me.num_Segments.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.num_Segments.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_Segments.Name = "num_Segments"
        Me.num_Segments.Size = New System.Drawing.Size(48, 20)
        Me.num_Segments.TabIndex = 44
        Me.num_Segments.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of segments"
        '
        'dbEffort
        '
        Me.dbEffort.Controls.Add(Me.rbAbsoluteEffort)
        Me.dbEffort.Controls.Add(Me.rbRelativeEffort)
        Me.dbEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dbEffort.Location = New System.Drawing.Point(8, 136)
        Me.dbEffort.Name = "dbEffort"
        Me.dbEffort.Size = New System.Drawing.Size(288, 80)
        Me.dbEffort.TabIndex = 24
        Me.dbEffort.TabStop = False
        Me.dbEffort.Text = "Effort Calibration"
        '
        'rbAbsoluteEffort
        '
        Me.rbAbsoluteEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAbsoluteEffort.Location = New System.Drawing.Point(16, 48)
        Me.rbAbsoluteEffort.Name = "rbAbsoluteEffort"
        Me.rbAbsoluteEffort.Size = New System.Drawing.Size(264, 24)
        Me.rbAbsoluteEffort.TabIndex = 1
        Me.rbAbsoluteEffort.Text = "Absolute Measure"
        '
        'rbRelativeEffort
        '
        Me.rbRelativeEffort.Checked = True
        Me.rbRelativeEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRelativeEffort.Location = New System.Drawing.Point(16, 24)
        Me.rbRelativeEffort.Name = "rbRelativeEffort"
        Me.rbRelativeEffort.Size = New System.Drawing.Size(264, 24)
        Me.rbRelativeEffort.TabIndex = 0
        Me.rbRelativeEffort.TabStop = True
        Me.rbRelativeEffort.Text = "Relative Measure (%)"
        '
        'gbOutcome
        '
        Me.gbOutcome.Controls.Add(Me.rbAbsoluteOutcome)
        Me.gbOutcome.Controls.Add(Me.rbRelativeOutcome)
        Me.gbOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbOutcome.Location = New System.Drawing.Point(8, 224)
        Me.gbOutcome.Name = "gbOutcome"
        Me.gbOutcome.Size = New System.Drawing.Size(288, 80)
        Me.gbOutcome.TabIndex = 25
        Me.gbOutcome.TabStop = False
        Me.gbOutcome.Text = "Outcome Calibration"
        '
        'rbAbsoluteOutcome
        '
        Me.rbAbsoluteOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAbsoluteOutcome.Location = New System.Drawing.Point(16, 48)
        Me.rbAbsoluteOutcome.Name = "rbAbsoluteOutcome"
        Me.rbAbsoluteOutcome.Size = New System.Drawing.Size(264, 24)
        Me.rbAbsoluteOutcome.TabIndex = 1
        Me.rbAbsoluteOutcome.Text = "Absolute Measure"
        '
        'rbRelativeOutcome
        '
        Me.rbRelativeOutcome.Checked = True
        Me.rbRelativeOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRelativeOutcome.Location = New System.Drawing.Point(16, 24)
        Me.rbRelativeOutcome.Name = "rbRelativeOutcome"
        Me.rbRelativeOutcome.Size = New System.Drawing.Size(264, 24)
        Me.rbRelativeOutcome.TabIndex = 0
        Me.rbRelativeOutcome.TabStop = True
        Me.rbRelativeOutcome.Text = "Relative Measure (%)"
        '
        'frmReAllocSimpleTemplate
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.cmd_Previous)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_OK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dbEffort)
        Me.Controls.Add(Me.gbOutcome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator/Create_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReAllocSimpleTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Resource Allocation Template"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.num_Segments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dbEffort.ResumeLayout(False)
        Me.gbOutcome.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
