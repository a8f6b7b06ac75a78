<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMNLSimpleTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents num_Cases As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Respondents As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_Alternatives As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmd_Previous As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents num_Variables As System.Windows.Forms.NumericUpDown
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMNLSimpleTemplate))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.num_Cases = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.num_Variables = New System.Windows.Forms.NumericUpDown()
        Me.num_Respondents = New System.Windows.Forms.NumericUpDown()
        Me.num_Alternatives = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmd_Previous = New System.Windows.Forms.Button()
        Me.cmd_Cancel = New System.Windows.Forms.Button()
        Me.cmd_OK = New System.Windows.Forms.Button()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.GroupBox1.SuspendLayout()
        CType(Me.num_Cases, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Variables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Respondents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_Alternatives, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.num_Cases)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.num_Variables)
        Me.GroupBox1.Controls.Add(Me.num_Respondents)
        Me.GroupBox1.Controls.Add(Me.num_Alternatives)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 216)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'num_Cases
        '
        Me.num_Cases.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Cases.Location = New System.Drawing.Point(224, 64)
        Me.num_Cases.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Cases.Name = "num_Cases"
        Me.num_Cases.Size = New System.Drawing.Size(48, 20)
        Me.num_Cases.TabIndex = 47
        Me.num_Cases.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(161, 13)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Number of cases per respondent"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label5.Location = New System.Drawing.Point(16, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(264, 40)
        Me.Label5.TabIndex = 45
        Me.Label5.Text = "(e.g., set number of alternatives to 1 for a Buy vs. No buy decision; or to 3 for " & _
            "a Buy A vs. Buy B vs. Buy C decision)"
        '
        'num_Variables
        '
        Me.num_Variables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Variables.Location = New System.Drawing.Point(224, 96)
        Me.num_Variables.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.num_Variables.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Variables.Name = "num_Variables"
        Me.num_Variables.Size = New System.Drawing.Size(48, 20)
        Me.num_Variables.TabIndex = 44
        Me.num_Variables.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'num_Respondents
        '
        Me.num_Respondents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Respondents.Location = New System.Drawing.Point(224, 32)
        Me.num_Respondents.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_Respondents.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Respondents.Name = "num_Respondents"
        Me.num_Respondents.Size = New System.Drawing.Size(48, 20)
        Me.num_Respondents.TabIndex = 43
        Me.num_Respondents.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'num_Alternatives
        '
        Me.num_Alternatives.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_Alternatives.Location = New System.Drawing.Point(224, 128)
        Me.num_Alternatives.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_Alternatives.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Alternatives.Name = "num_Alternatives"
        Me.num_Alternatives.Size = New System.Drawing.Size(48, 20)
        Me.num_Alternatives.TabIndex = 42
        Me.num_Alternatives.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(163, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Number of independent variables"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Number of respondents"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of alternatives"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Please select the options to create the Customer Choice Template."
        '
        'cmd_Previous
        '
        Me.cmd_Previous.Enabled = False
        Me.cmd_Previous.Location = New System.Drawing.Point(128, 360)
        Me.cmd_Previous.Name = "cmd_Previous"
        Me.cmd_Previous.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Previous.TabIndex = 43
        Me.cmd_Previous.Text = "< &Previous"
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(40, 360)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 42
        Me.cmd_Cancel.Text = "Cancel"
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_OK.Location = New System.Drawing.Point(216, 360)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(80, 24)
        Me.cmd_OK.TabIndex = 41
        Me.cmd_OK.Text = "&OK"
        '
        'frmMNLSimpleTemplate
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(306, 396)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmd_Previous)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Create_Multinomial_Logit_Analysis_Template_(expert)." & _
                "htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMNLSimpleTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Customer Choice Template"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.num_Cases, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Variables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Respondents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_Alternatives, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
