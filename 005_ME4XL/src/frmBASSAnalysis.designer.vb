<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBASSAnalysis
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenBASSModel As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents numForecastPeriods As System.Windows.Forms.NumericUpDown
    Friend WithEvents numParameterQ As System.Windows.Forms.NumericUpDown
    Friend WithEvents numParameterP As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMarketPotential As System.Windows.Forms.CheckBox
    Friend WithEvents chkParameterQ As System.Windows.Forms.CheckBox
    Friend WithEvents chkVaryParameters As System.Windows.Forms.CheckBox
    Friend WithEvents numMarketPotential As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkParameterP As System.Windows.Forms.CheckBox
    Friend WithEvents chkPastData As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveChoice As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents lblNextStep As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBASSAnalysis))
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkGenBASSModel = New System.Windows.Forms.CheckBox()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblNextStep = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numForecastPeriods = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.numParameterQ = New System.Windows.Forms.NumericUpDown()
        Me.numParameterP = New System.Windows.Forms.NumericUpDown()
        Me.chkMarketPotential = New System.Windows.Forms.CheckBox()
        Me.chkParameterQ = New System.Windows.Forms.CheckBox()
        Me.chkVaryParameters = New System.Windows.Forms.CheckBox()
        Me.numMarketPotential = New System.Windows.Forms.NumericUpDown()
        Me.chkParameterP = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkPastData = New System.Windows.Forms.CheckBox()
        Me.chkSaveChoice = New System.Windows.Forms.CheckBox()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numForecastPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.numParameterQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numParameterP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMarketPotential, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(544, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please select the options to run your Bass analysis."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkGenBASSModel)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 56)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Generalized Bass Model"
        '
        'chkGenBASSModel
        '
        Me.chkGenBASSModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenBASSModel.Location = New System.Drawing.Point(16, 24)
        Me.chkGenBASSModel.Name = "chkGenBASSModel"
        Me.chkGenBASSModel.Size = New System.Drawing.Size(224, 24)
        Me.chkGenBASSModel.TabIndex = 0
        Me.chkGenBASSModel.Text = "Generalized Bass Model"
        '
        'cmdNext
        '
        Me.cmdNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdNext.Location = New System.Drawing.Point(472, 304)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(80, 24)
        Me.cmdNext.TabIndex = 7
        Me.cmdNext.Text = "&Next >"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(384, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblNextStep)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(264, 200)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 88)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'lblNextStep
        '
        Me.lblNextStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNextStep.Location = New System.Drawing.Point(16, 24)
        Me.lblNextStep.Name = "lblNextStep"
        Me.lblNextStep.Size = New System.Drawing.Size(264, 56)
        Me.lblNextStep.TabIndex = 0
        Me.lblNextStep.Text = "Next, you will be asked to select Cell Ranges for the Bass parameters, Forecasting scenarios, Past data, and Future price/advertising levels"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.numForecastPeriods)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(9, 192)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(247, 56)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Forecasting"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number of Periods to Forecast"
        '
        'numForecastPeriods
        '
        Me.numForecastPeriods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numForecastPeriods.Location = New System.Drawing.Point(184, 24)
        Me.numForecastPeriods.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numForecastPeriods.Name = "numForecastPeriods"
        Me.numForecastPeriods.Size = New System.Drawing.Size(48, 20)
        Me.numForecastPeriods.TabIndex = 1
        Me.numForecastPeriods.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.numParameterQ)
        Me.GroupBox4.Controls.Add(Me.numParameterP)
        Me.GroupBox4.Controls.Add(Me.chkMarketPotential)
        Me.GroupBox4.Controls.Add(Me.chkParameterQ)
        Me.GroupBox4.Controls.Add(Me.chkVaryParameters)
        Me.GroupBox4.Controls.Add(Me.numMarketPotential)
        Me.GroupBox4.Controls.Add(Me.chkParameterP)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(264, 64)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(288, 128)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Sensitivity Analysis"
        '
        'numParameterQ
        '
        Me.numParameterQ.DecimalPlaces = 2
        Me.numParameterQ.Enabled = False
        Me.numParameterQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numParameterQ.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numParameterQ.Location = New System.Drawing.Point(224, 74)
        Me.numParameterQ.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numParameterQ.Name = "numParameterQ"
        Me.numParameterQ.Size = New System.Drawing.Size(48, 20)
        Me.numParameterQ.TabIndex = 4
        Me.numParameterQ.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'numParameterP
        '
        Me.numParameterP.DecimalPlaces = 2
        Me.numParameterP.Enabled = False
        Me.numParameterP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numParameterP.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numParameterP.Location = New System.Drawing.Point(224, 50)
        Me.numParameterP.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numParameterP.Name = "numParameterP"
        Me.numParameterP.Size = New System.Drawing.Size(48, 20)
        Me.numParameterP.TabIndex = 2
        Me.numParameterP.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'chkMarketPotential
        '
        Me.chkMarketPotential.Checked = True
        Me.chkMarketPotential.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMarketPotential.Enabled = False
        Me.chkMarketPotential.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMarketPotential.Location = New System.Drawing.Point(32, 96)
        Me.chkMarketPotential.Name = "chkMarketPotential"
        Me.chkMarketPotential.Size = New System.Drawing.Size(120, 24)
        Me.chkMarketPotential.TabIndex = 5
        Me.chkMarketPotential.Text = "Market Potential"
        '
        'chkParameterQ
        '
        Me.chkParameterQ.Checked = True
        Me.chkParameterQ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkParameterQ.Enabled = False
        Me.chkParameterQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkParameterQ.Location = New System.Drawing.Point(32, 72)
        Me.chkParameterQ.Name = "chkParameterQ"
        Me.chkParameterQ.Size = New System.Drawing.Size(120, 24)
        Me.chkParameterQ.TabIndex = 3
        Me.chkParameterQ.Text = "Parameter q"
        '
        'chkVaryParameters
        '
        Me.chkVaryParameters.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVaryParameters.Location = New System.Drawing.Point(16, 22)
        Me.chkVaryParameters.Name = "chkVaryParameters"
        Me.chkVaryParameters.Size = New System.Drawing.Size(208, 24)
        Me.chkVaryParameters.TabIndex = 0
        Me.chkVaryParameters.Text = "Vary Parameters by Plus/Minus"
        '
        'numMarketPotential
        '
        Me.numMarketPotential.DecimalPlaces = 2
        Me.numMarketPotential.Enabled = False
        Me.numMarketPotential.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numMarketPotential.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numMarketPotential.Location = New System.Drawing.Point(224, 98)
        Me.numMarketPotential.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.numMarketPotential.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numMarketPotential.Name = "numMarketPotential"
        Me.numMarketPotential.Size = New System.Drawing.Size(48, 20)
        Me.numMarketPotential.TabIndex = 6
        Me.numMarketPotential.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkParameterP
        '
        Me.chkParameterP.Checked = True
        Me.chkParameterP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkParameterP.Enabled = False
        Me.chkParameterP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkParameterP.Location = New System.Drawing.Point(32, 48)
        Me.chkParameterP.Name = "chkParameterP"
        Me.chkParameterP.Size = New System.Drawing.Size(120, 24)
        Me.chkParameterP.TabIndex = 1
        Me.chkParameterP.Text = "Parameter p"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkPastData)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(248, 58)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Past Data"
        '
        'chkPastData
        '
        Me.chkPastData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPastData.Location = New System.Drawing.Point(16, 24)
        Me.chkPastData.Name = "chkPastData"
        Me.chkPastData.Size = New System.Drawing.Size(224, 24)
        Me.chkPastData.TabIndex = 0
        Me.chkPastData.Text = "Plot Adoptions from Past Periods"
        '
        'chkSaveChoice
        '
        Me.chkSaveChoice.Location = New System.Drawing.Point(8, 304)
        Me.chkSaveChoice.Name = "chkSaveChoice"
        Me.chkSaveChoice.Size = New System.Drawing.Size(288, 24)
        Me.chkSaveChoice.TabIndex = 6
        Me.chkSaveChoice.Text = "Save choices in current spreadsheet"
        '
        'frmBASSAnalysis
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(562, 340)
        Me.Controls.Add(Me.chkSaveChoice)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Bass\Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBASSAnalysis"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bass"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numForecastPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.numParameterQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numParameterP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMarketPotential, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
