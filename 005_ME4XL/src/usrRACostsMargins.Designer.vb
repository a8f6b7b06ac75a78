<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRACostsMargins
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbBaseScenario = New System.Windows.Forms.GroupBox()
        Me.chkMarginsPerOutcome = New System.Windows.Forms.CheckBox()
        Me.chkCostPerEffort = New System.Windows.Forms.CheckBox()
        Me.chkCurrentOutcome = New System.Windows.Forms.CheckBox()
        Me.chkCurrentEffort = New System.Windows.Forms.CheckBox()
        Me.lblMarginPerOutcome = New System.Windows.Forms.Label()
        Me.lblCostPerEffort = New System.Windows.Forms.Label()
        Me.lblCurrentOutcome = New System.Windows.Forms.Label()
        Me.lblCurrentEffort = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.scrPanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.gbBaseScenario.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbBaseScenario
        '
        Me.gbBaseScenario.Controls.Add(Me.chkMarginsPerOutcome)
        Me.gbBaseScenario.Controls.Add(Me.chkCostPerEffort)
        Me.gbBaseScenario.Controls.Add(Me.chkCurrentOutcome)
        Me.gbBaseScenario.Controls.Add(Me.chkCurrentEffort)
        Me.gbBaseScenario.Controls.Add(Me.lblMarginPerOutcome)
        Me.gbBaseScenario.Controls.Add(Me.lblCostPerEffort)
        Me.gbBaseScenario.Controls.Add(Me.lblCurrentOutcome)
        Me.gbBaseScenario.Controls.Add(Me.lblCurrentEffort)
        Me.gbBaseScenario.Controls.Add(Me.Label1)
        Me.gbBaseScenario.Controls.Add(Me.scrPanel)
        Me.gbBaseScenario.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbBaseScenario.Location = New System.Drawing.Point(2, 34)
        Me.gbBaseScenario.Name = "gbBaseScenario"
        Me.gbBaseScenario.Size = New System.Drawing.Size(568, 355)
        Me.gbBaseScenario.TabIndex = 30
        Me.gbBaseScenario.TabStop = False
        Me.gbBaseScenario.Text = "Base Scenario"
        '
        'chkMarginsPerOutcome
        '
        Me.chkMarginsPerOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMarginsPerOutcome.Location = New System.Drawing.Point(456, 72)
        Me.chkMarginsPerOutcome.Name = "chkMarginsPerOutcome"
        Me.chkMarginsPerOutcome.Size = New System.Drawing.Size(96, 24)
        Me.chkMarginsPerOutcome.TabIndex = 67
        Me.chkMarginsPerOutcome.Text = "Same for all"
        '
        'chkCostPerEffort
        '
        Me.chkCostPerEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCostPerEffort.Location = New System.Drawing.Point(352, 72)
        Me.chkCostPerEffort.Name = "chkCostPerEffort"
        Me.chkCostPerEffort.Size = New System.Drawing.Size(96, 24)
        Me.chkCostPerEffort.TabIndex = 66
        Me.chkCostPerEffort.Text = "Same for all"
        '
        'chkCurrentOutcome
        '
        Me.chkCurrentOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCurrentOutcome.Location = New System.Drawing.Point(248, 72)
        Me.chkCurrentOutcome.Name = "chkCurrentOutcome"
        Me.chkCurrentOutcome.Size = New System.Drawing.Size(96, 24)
        Me.chkCurrentOutcome.TabIndex = 65
        Me.chkCurrentOutcome.Text = "Same for all"
        '
        'chkCurrentEffort
        '
        Me.chkCurrentEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCurrentEffort.Location = New System.Drawing.Point(144, 72)
        Me.chkCurrentEffort.Name = "chkCurrentEffort"
        Me.chkCurrentEffort.Size = New System.Drawing.Size(96, 24)
        Me.chkCurrentEffort.TabIndex = 64
        Me.chkCurrentEffort.Text = "Same for all"
        '
        'lblMarginPerOutcome
        '
        Me.lblMarginPerOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarginPerOutcome.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMarginPerOutcome.Location = New System.Drawing.Point(456, 19)
        Me.lblMarginPerOutcome.Name = "lblMarginPerOutcome"
        Me.lblMarginPerOutcome.Size = New System.Drawing.Size(96, 52)
        Me.lblMarginPerOutcome.TabIndex = 4
        Me.lblMarginPerOutcome.Text = "Gross Margin per "
        Me.lblMarginPerOutcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCostPerEffort
        '
        Me.lblCostPerEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCostPerEffort.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblCostPerEffort.Location = New System.Drawing.Point(352, 19)
        Me.lblCostPerEffort.Name = "lblCostPerEffort"
        Me.lblCostPerEffort.Size = New System.Drawing.Size(96, 52)
        Me.lblCostPerEffort.TabIndex = 3
        Me.lblCostPerEffort.Text = "Cost per "
        Me.lblCostPerEffort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentOutcome
        '
        Me.lblCurrentOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentOutcome.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblCurrentOutcome.Location = New System.Drawing.Point(248, 19)
        Me.lblCurrentOutcome.Name = "lblCurrentOutcome"
        Me.lblCurrentOutcome.Size = New System.Drawing.Size(96, 52)
        Me.lblCurrentOutcome.TabIndex = 2
        Me.lblCurrentOutcome.Text = "Current "
        Me.lblCurrentOutcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentEffort
        '
        Me.lblCurrentEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentEffort.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblCurrentEffort.Location = New System.Drawing.Point(144, 19)
        Me.lblCurrentEffort.Name = "lblCurrentEffort"
        Me.lblCurrentEffort.Size = New System.Drawing.Size(96, 52)
        Me.lblCurrentEffort.TabIndex = 1
        Me.lblCurrentEffort.Text = "Current "
        Me.lblCurrentEffort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(16, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 52)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Segments"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scrPanel
        '
        Me.scrPanel.AutoScroll = True
        Me.scrPanel.Location = New System.Drawing.Point(6, 102)
        Me.scrPanel.Name = "scrPanel"
        Me.scrPanel.Size = New System.Drawing.Size(556, 247)
        Me.scrPanel.TabIndex = 68
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(580, 32)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Enter the base scenario (current efforts and outcomes) and cost and gross margin figures per segment.      You can also edit these values directly in the spreadsheet after you close this dialog box"
        '
        'usrRACostsMargins
        '
        Me.Controls.Add(Me.gbBaseScenario)
        Me.Controls.Add(Me.Label4)
        Me.Name = "usrRACostsMargins"
        Me.Size = New System.Drawing.Size(576, 396)
        Me.gbBaseScenario.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbBaseScenario As System.Windows.Forms.GroupBox
    Friend WithEvents lblMarginPerOutcome As System.Windows.Forms.Label
    Friend WithEvents lblCostPerEffort As System.Windows.Forms.Label
    Friend WithEvents lblCurrentOutcome As System.Windows.Forms.Label
    Friend WithEvents lblCurrentEffort As System.Windows.Forms.Label
    Friend WithEvents chkMarginsPerOutcome As System.Windows.Forms.CheckBox
    Friend WithEvents chkCostPerEffort As System.Windows.Forms.CheckBox
    Friend WithEvents chkCurrentOutcome As System.Windows.Forms.CheckBox
    Friend WithEvents chkCurrentEffort As System.Windows.Forms.CheckBox
    Friend WithEvents scrPanel As System.Windows.Forms.Panel
    Friend WithEvents UsrRASegament1 As usrRASegment
End Class
