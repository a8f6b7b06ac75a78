<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBASSSimpleTemplate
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
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents num_PriceCoeff As System.Windows.Forms.NumericUpDown
    Private WithEvents num_AdvCoeff As System.Windows.Forms.NumericUpDown
    Private WithEvents num_ForecastPeriods As System.Windows.Forms.NumericUpDown
    Private WithEvents chkGenBassModel As System.Windows.Forms.CheckBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents num_PastPeriods As System.Windows.Forms.NumericUpDown
    Private WithEvents num_ForecastScenarios As System.Windows.Forms.NumericUpDown
    Private WithEvents chkPastPeriods As System.Windows.Forms.CheckBox
    Private WithEvents lblPriceCoeff As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Private WithEvents lblAdvCoeff As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBASSSimpleTemplate))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.num_PriceCoeff = New System.Windows.Forms.NumericUpDown
        Me.num_AdvCoeff = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.num_ForecastPeriods = New System.Windows.Forms.NumericUpDown
        Me.lblPriceCoeff = New System.Windows.Forms.Label
        Me.lblAdvCoeff = New System.Windows.Forms.Label
        Me.chkGenBassModel = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkPastPeriods = New System.Windows.Forms.CheckBox
        Me.num_PastPeriods = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.num_ForecastScenarios = New System.Windows.Forms.NumericUpDown
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox2.SuspendLayout()
        CType(Me.num_PriceCoeff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_AdvCoeff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_ForecastPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.num_PastPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.num_ForecastScenarios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.num_PriceCoeff)
        Me.GroupBox2.Controls.Add(Me.num_AdvCoeff)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.num_ForecastPeriods)
        Me.GroupBox2.Controls.Add(Me.lblPriceCoeff)
        Me.GroupBox2.Controls.Add(Me.lblAdvCoeff)
        Me.GroupBox2.Controls.Add(Me.chkGenBassModel)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 152)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Generalized Bass Model"
        '
        'num_PriceCoeff
        '
        Me.num_PriceCoeff.DecimalPlaces = 3
        Me.num_PriceCoeff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_PriceCoeff.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.num_PriceCoeff.Location = New System.Drawing.Point(218, 88)
        Me.num_PriceCoeff.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_PriceCoeff.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_PriceCoeff.Name = "num_PriceCoeff"
        Me.num_PriceCoeff.Size = New System.Drawing.Size(54, 20)
        Me.num_PriceCoeff.TabIndex = 57
        Me.num_PriceCoeff.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        'num_AdvCoeff
        '
        Me.num_AdvCoeff.DecimalPlaces = 3
        Me.num_AdvCoeff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_AdvCoeff.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.num_AdvCoeff.Location = New System.Drawing.Point(218, 56)
        Me.num_AdvCoeff.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_AdvCoeff.Minimum = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.num_AdvCoeff.Name = "num_AdvCoeff"
        Me.num_AdvCoeff.Size = New System.Drawing.Size(54, 20)
        Me.num_AdvCoeff.TabIndex = 56
        Me.num_AdvCoeff.Value = New Decimal(New Integer() {65, 0, 0, 131072})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 122)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 13)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "Number of Periods to Forecast"
        '
        'num_ForecastPeriods
        '
        Me.num_ForecastPeriods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_ForecastPeriods.Location = New System.Drawing.Point(218, 120)
        Me.num_ForecastPeriods.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_ForecastPeriods.Name = "num_ForecastPeriods"
        Me.num_ForecastPeriods.Size = New System.Drawing.Size(54, 20)
        Me.num_ForecastPeriods.TabIndex = 55
        Me.num_ForecastPeriods.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'lblPriceCoeff
        '
        Me.lblPriceCoeff.AutoSize = True
        Me.lblPriceCoeff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceCoeff.Location = New System.Drawing.Point(32, 90)
        Me.lblPriceCoeff.Name = "lblPriceCoeff"
        Me.lblPriceCoeff.Size = New System.Drawing.Size(129, 13)
        Me.lblPriceCoeff.TabIndex = 51
        Me.lblPriceCoeff.Text = "Price Coefficient (medium)"
        '
        'lblAdvCoeff
        '
        Me.lblAdvCoeff.AutoSize = True
        Me.lblAdvCoeff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvCoeff.Location = New System.Drawing.Point(32, 58)
        Me.lblAdvCoeff.Name = "lblAdvCoeff"
        Me.lblAdvCoeff.Size = New System.Drawing.Size(157, 13)
        Me.lblAdvCoeff.TabIndex = 50
        Me.lblAdvCoeff.Text = "Advertising Coefficient (medium)"
        '
        'chkGenBassModel
        '
        Me.chkGenBassModel.Checked = True
        Me.chkGenBassModel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenBassModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenBassModel.Location = New System.Drawing.Point(16, 24)
        Me.chkGenBassModel.Name = "chkGenBassModel"
        Me.chkGenBassModel.Size = New System.Drawing.Size(264, 24)
        Me.chkGenBassModel.TabIndex = 11
        Me.chkGenBassModel.Text = "Generalized Bass Model"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(216, 376)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 24)
        Me.cmdOK.TabIndex = 33
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(128, 376)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 35
        Me.cmdCancel.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Please select the options to create a template for your Bass analysis."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkPastPeriods)
        Me.GroupBox1.Controls.Add(Me.num_PastPeriods)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 288)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 64)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Past Data"
        '
        'chkPastPeriods
        '
        Me.chkPastPeriods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPastPeriods.Location = New System.Drawing.Point(12, 24)
        Me.chkPastPeriods.Name = "chkPastPeriods"
        Me.chkPastPeriods.Size = New System.Drawing.Size(204, 32)
        Me.chkPastPeriods.TabIndex = 46
        Me.chkPastPeriods.Text = "Past Periods Available for Model Estimation"
        '
        'num_PastPeriods
        '
        Me.num_PastPeriods.Enabled = False
        Me.num_PastPeriods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_PastPeriods.Location = New System.Drawing.Point(218, 30)
        Me.num_PastPeriods.Name = "num_PastPeriods"
        Me.num_PastPeriods.Size = New System.Drawing.Size(54, 20)
        Me.num_PastPeriods.TabIndex = 45
        Me.num_PastPeriods.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.num_ForecastScenarios)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 56)
        Me.GroupBox3.TabIndex = 38
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Forecasting Scenarios"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(188, 13)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "Placeholders of Forecasting Scenarios"
        '
        'num_ForecastScenarios
        '
        Me.num_ForecastScenarios.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_ForecastScenarios.Location = New System.Drawing.Point(218, 24)
        Me.num_ForecastScenarios.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_ForecastScenarios.Name = "num_ForecastScenarios"
        Me.num_ForecastScenarios.Size = New System.Drawing.Size(54, 20)
        Me.num_ForecastScenarios.TabIndex = 45
        Me.num_ForecastScenarios.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'frmBASSSimpleTemplate
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Bass\Create_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBASSSimpleTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Bass Template"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.num_PriceCoeff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_AdvCoeff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_ForecastPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.num_PastPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.num_ForecastScenarios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
