<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRAOptions
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rbAbsoluteOutcome As System.Windows.Forms.RadioButton
    Friend WithEvents rbRelativeOutcome As System.Windows.Forms.RadioButton
    Friend WithEvents rbAbsoluteEffort As System.Windows.Forms.RadioButton
    Friend WithEvents rbRelativeEffort As System.Windows.Forms.RadioButton
    Friend WithEvents txtOutcomeUnit As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbOutcome As System.Windows.Forms.GroupBox
    Friend WithEvents dbEffort As System.Windows.Forms.GroupBox
    Friend WithEvents gbUnits As System.Windows.Forms.GroupBox
    Friend WithEvents txtEffortUnit As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.gbOutcome = New System.Windows.Forms.GroupBox
        Me.rbAbsoluteOutcome = New System.Windows.Forms.RadioButton
        Me.rbRelativeOutcome = New System.Windows.Forms.RadioButton
        Me.dbEffort = New System.Windows.Forms.GroupBox
        Me.rbAbsoluteEffort = New System.Windows.Forms.RadioButton
        Me.rbRelativeEffort = New System.Windows.Forms.RadioButton
        Me.gbUnits = New System.Windows.Forms.GroupBox
        Me.txtOutcomeUnit = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtEffortUnit = New System.Windows.Forms.TextBox
        Me.gbOutcome.SuspendLayout()
        Me.dbEffort.SuspendLayout()
        Me.gbUnits.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please select the options to design a Resource Allocation Template."
        '
        'gbOutcome
        '
        Me.gbOutcome.Controls.Add(Me.rbAbsoluteOutcome)
        Me.gbOutcome.Controls.Add(Me.rbRelativeOutcome)
        Me.gbOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbOutcome.Location = New System.Drawing.Point(5, 280)
        Me.gbOutcome.Name = "gbOutcome"
        Me.gbOutcome.Size = New System.Drawing.Size(288, 80)
        Me.gbOutcome.TabIndex = 3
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
        'dbEffort
        '
        Me.dbEffort.Controls.Add(Me.rbAbsoluteEffort)
        Me.dbEffort.Controls.Add(Me.rbRelativeEffort)
        Me.dbEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dbEffort.Location = New System.Drawing.Point(5, 192)
        Me.dbEffort.Name = "dbEffort"
        Me.dbEffort.Size = New System.Drawing.Size(288, 80)
        Me.dbEffort.TabIndex = 2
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
        'gbUnits
        '
        Me.gbUnits.Controls.Add(Me.txtOutcomeUnit)
        Me.gbUnits.Controls.Add(Me.Label5)
        Me.gbUnits.Controls.Add(Me.Label1)
        Me.gbUnits.Controls.Add(Me.Label2)
        Me.gbUnits.Controls.Add(Me.Label3)
        Me.gbUnits.Controls.Add(Me.txtEffortUnit)
        Me.gbUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbUnits.Location = New System.Drawing.Point(5, 64)
        Me.gbUnits.Name = "gbUnits"
        Me.gbUnits.Size = New System.Drawing.Size(288, 120)
        Me.gbUnits.TabIndex = 1
        Me.gbUnits.TabStop = False
        Me.gbUnits.Text = "Measurement Units"
        '
        'txtOutcomeUnit
        '
        Me.txtOutcomeUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutcomeUnit.Location = New System.Drawing.Point(96, 72)
        Me.txtOutcomeUnit.Name = "txtOutcomeUnit"
        Me.txtOutcomeUnit.Size = New System.Drawing.Size(176, 20)
        Me.txtOutcomeUnit.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Outcome Unit:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Effort Unit:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label2.Location = New System.Drawing.Point(86, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "(e.g., advertising dollars, sales reps)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label3.Location = New System.Drawing.Point(135, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "(e.g., revenues, units sold)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEffortUnit
        '
        Me.txtEffortUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEffortUnit.Location = New System.Drawing.Point(96, 24)
        Me.txtEffortUnit.Name = "txtEffortUnit"
        Me.txtEffortUnit.Size = New System.Drawing.Size(176, 20)
        Me.txtEffortUnit.TabIndex = 0
        '
        'usrRAOptions
        '
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.gbOutcome)
        Me.Controls.Add(Me.dbEffort)
        Me.Controls.Add(Me.gbUnits)
        Me.Name = "usrRAOptions"
        Me.Size = New System.Drawing.Size(296, 368)
        Me.gbOutcome.ResumeLayout(False)
        Me.dbEffort.ResumeLayout(False)
        Me.gbUnits.ResumeLayout(False)
        Me.gbUnits.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
