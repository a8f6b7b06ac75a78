Imports PLUSManaged
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRACalibrate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkSaveChoice As System.Windows.Forms.CheckBox
    Friend WithEvents cbDiagnostics As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLogit As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdbudg As System.Windows.Forms.RadioButton
    Friend WithEvents rbExp As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents cbFunction As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRACalibrate))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbDiagnostics = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkSaveChoice = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbFunction = New System.Windows.Forms.CheckBox
        Me.rbExp = New System.Windows.Forms.RadioButton
        Me.rbLogit = New System.Windows.Forms.RadioButton
        Me.rbAdbudg = New System.Windows.Forms.RadioButton
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbDiagnostics)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 56)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Option"
        '
        'cbDiagnostics
        '
        Me.cbDiagnostics.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbDiagnostics.Location = New System.Drawing.Point(16, 24)
        Me.cbDiagnostics.Name = "cbDiagnostics"
        Me.cbDiagnostics.Size = New System.Drawing.Size(264, 24)
        Me.cbDiagnostics.TabIndex = 0
        Me.cbDiagnostics.Text = "Generate a Diagnostic Workbook"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 256)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 40)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Next, you will be asked to select Cell Ranges for the Calibration Data, Base Scen" & _
            "ario and Recommended Scenario."
        '
        'btnNext
        '
        Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNext.Location = New System.Drawing.Point(216, 376)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 39
        Me.btnNext.Text = "&Next >"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(128, 376)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 41
        Me.btnCancel.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Please select the options to calibrate the response curves of your resource alloc" & _
            "ation analysis."
        '
        'chkSaveChoice
        '
        Me.chkSaveChoice.Location = New System.Drawing.Point(8, 344)
        Me.chkSaveChoice.Name = "chkSaveChoice"
        Me.chkSaveChoice.Size = New System.Drawing.Size(288, 24)
        Me.chkSaveChoice.TabIndex = 45
        Me.chkSaveChoice.Text = "Save choices in current spreadsheet"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbFunction)
        Me.GroupBox1.Controls.Add(Me.rbExp)
        Me.GroupBox1.Controls.Add(Me.rbLogit)
        Me.GroupBox1.Controls.Add(Me.rbAdbudg)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 120)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Response Functions"
        '
        'cbFunction
        '
        Me.cbFunction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFunction.Location = New System.Drawing.Point(16, 24)
        Me.cbFunction.Name = "cbFunction"
        Me.cbFunction.Size = New System.Drawing.Size(264, 24)
        Me.cbFunction.TabIndex = 4
        Me.cbFunction.Text = "Specify Functional Form (expert users only)"
        '
        'rbExp
        '
        Me.rbExp.Enabled = False
        Me.rbExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbExp.Location = New System.Drawing.Point(32, 70)
        Me.rbExp.Name = "rbExp"
        Me.rbExp.Size = New System.Drawing.Size(120, 24)
        Me.rbExp.TabIndex = 3
        Me.rbExp.Text = "Exponential"
        '
        'rbLogit
        '
        Me.rbLogit.Enabled = False
        Me.rbLogit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbLogit.Location = New System.Drawing.Point(32, 92)
        Me.rbLogit.Name = "rbLogit"
        Me.rbLogit.Size = New System.Drawing.Size(120, 24)
        Me.rbLogit.TabIndex = 2
        Me.rbLogit.Text = "Logit"
        '
        'rbAdbudg
        '
        Me.rbAdbudg.Checked = True
        Me.rbAdbudg.Enabled = False
        Me.rbAdbudg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAdbudg.Location = New System.Drawing.Point(32, 48)
        Me.rbAdbudg.Name = "rbAdbudg"
        Me.rbAdbudg.Size = New System.Drawing.Size(120, 24)
        Me.rbAdbudg.TabIndex = 1
        Me.rbAdbudg.TabStop = True
        Me.rbAdbudg.Text = "AdBudg"
        '
        'frmRACalibrate
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkSaveChoice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator\Calibrating_Response_Curves.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRACalibrate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resource Allocation"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
