Partial Class frmGESimpleTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmd_Prev As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents num_VerFactors As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_HorFactors As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Items As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents num_Weights As System.Windows.Forms.NumericUpDown
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGESimpleTemplate))
        Me.cmd_Prev = New System.Windows.Forms.Button
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.num_Weights = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.num_VerFactors = New System.Windows.Forms.NumericUpDown
        Me.num_HorFactors = New System.Windows.Forms.NumericUpDown
        Me.num_Items = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        CType(Me.num_Weights, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_VerFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_HorFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Items, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmd_Prev
        '
        Me.cmd_Prev.Enabled = False
        Me.cmd_Prev.Location = New System.Drawing.Point(128, 360)
        Me.cmd_Prev.Name = "cmd_Prev"
        Me.cmd_Prev.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Prev.TabIndex = 3
        Me.cmd_Prev.Text = "< &Previous"
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(40, 360)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 4
        Me.cmd_Cancel.Text = "Cancel"
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_OK.Location = New System.Drawing.Point(216, 360)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(80, 24)
        Me.cmd_OK.TabIndex = 2
        Me.cmd_OK.Text = "&OK"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please select the options to create the GE Portfolio Matrix Template."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.num_Weights)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.num_VerFactors)
        Me.GroupBox1.Controls.Add(Me.num_HorFactors)
        Me.GroupBox1.Controls.Add(Me.num_Items)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 176)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'num_Weights
        '
        Me.num_Weights.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Weights.Location = New System.Drawing.Point(224, 128)
        Me.num_Weights.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_Weights.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Weights.Name = "num_Weights"
        Me.num_Weights.Size = New System.Drawing.Size(48, 20)
        Me.num_Weights.TabIndex = 7
        Me.num_Weights.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Number of weight sets"
        '
        'num_VerFactors
        '
        Me.num_VerFactors.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_VerFactors.Location = New System.Drawing.Point(224, 96)
        Me.num_VerFactors.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_VerFactors.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_VerFactors.Name = "num_VerFactors"
        Me.num_VerFactors.Size = New System.Drawing.Size(48, 20)
        Me.num_VerFactors.TabIndex = 5
        Me.num_VerFactors.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'num_HorFactors
        '
        Me.num_HorFactors.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_HorFactors.Location = New System.Drawing.Point(224, 64)
        Me.num_HorFactors.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_HorFactors.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_HorFactors.Name = "num_HorFactors"
        Me.num_HorFactors.Size = New System.Drawing.Size(48, 20)
        Me.num_HorFactors.TabIndex = 3
        Me.num_HorFactors.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'num_Items
        '
        Me.num_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Items.Location = New System.Drawing.Point(224, 32)
        Me.num_Items.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_Items.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_Items.Name = "num_Items"
        Me.num_Items.Size = New System.Drawing.Size(48, 20)
        Me.num_Items.TabIndex = 1
        Me.num_Items.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(159, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Number of factors, vertical axis"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(173, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Number of factors, horizontal axis"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(166, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number of items (e.g., products)"
        '
        'frmGESimpleTemplate
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(306, 396)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmd_Prev)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Expert_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGESimpleTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create GE Template"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.num_Weights, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_VerFactors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_HorFactors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Items, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
