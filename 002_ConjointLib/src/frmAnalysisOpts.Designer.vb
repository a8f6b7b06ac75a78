Option Strict Off
Option Explicit On
Partial Class frmAnalysisOpts
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents numerNumOptProds As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbOptimalProds As System.Windows.Forms.RadioButton
    Friend WithEvents rbWithNewProds As System.Windows.Forms.RadioButton
    Friend WithEvents rbExistProdOnly As System.Windows.Forms.RadioButton
    Friend WithEvents chkSaveChoices As System.Windows.Forms.CheckBox
    Friend WithEvents lblNextSteps As System.Windows.Forms.Label
    Friend WithEvents chkMarketShares As System.Windows.Forms.CheckBox
    Friend WithEvents chkFirsCol As System.Windows.Forms.CheckBox
    Friend WithEvents chkLastCol As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncrRev As System.Windows.Forms.CheckBox
    Friend WithEvents rbLogit As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlphaRule As System.Windows.Forms.RadioButton
    Friend WithEvents rbShareOfPref As System.Windows.Forms.RadioButton
    Friend WithEvents rbFirstChoice As System.Windows.Forms.RadioButton
    Friend WithEvents lblBaseRevenue As System.Windows.Forms.Label
    Friend WithEvents txtBaseRevenue As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents chkInclusion As System.Windows.Forms.CheckBox
    Friend WithEvents tbOptimize As System.Windows.Forms.TrackBar
    Friend WithEvents lblOptimize As System.Windows.Forms.Label
    Friend WithEvents rbOptimizeMarketShares As System.Windows.Forms.RadioButton
    Friend WithEvents rbOptimizeRevenue As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnalysisOpts))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.rbOptimizeRevenue = New System.Windows.Forms.RadioButton
    Me.numerNumOptProds = New System.Windows.Forms.NumericUpDown
    Me.rbOptimizeMarketShares = New System.Windows.Forms.RadioButton
    Me.rbOptimalProds = New System.Windows.Forms.RadioButton
    Me.chkInclusion = New System.Windows.Forms.CheckBox
    Me.rbWithNewProds = New System.Windows.Forms.RadioButton
    Me.rbExistProdOnly = New System.Windows.Forms.RadioButton
    Me.chkSaveChoices = New System.Windows.Forms.CheckBox
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.lblOptimize = New System.Windows.Forms.Label
    Me.tbOptimize = New System.Windows.Forms.TrackBar
    Me.lblNextSteps = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Button7 = New System.Windows.Forms.Button
    Me.Button1 = New System.Windows.Forms.Button
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.lblBaseRevenue = New System.Windows.Forms.Label
    Me.txtBaseRevenue = New System.Windows.Forms.TextBox
    Me.chkMarketShares = New System.Windows.Forms.CheckBox
    Me.chkFirsCol = New System.Windows.Forms.CheckBox
    Me.chkLastCol = New System.Windows.Forms.CheckBox
    Me.chkIncrRev = New System.Windows.Forms.CheckBox
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.rbLogit = New System.Windows.Forms.RadioButton
    Me.rbAlphaRule = New System.Windows.Forms.RadioButton
    Me.rbShareOfPref = New System.Windows.Forms.RadioButton
    Me.rbFirstChoice = New System.Windows.Forms.RadioButton
    Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
    Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.GroupBox1.SuspendLayout()
    CType(Me.numerNumOptProds, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox3.SuspendLayout()
    CType(Me.tbOptimize, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.Panel1)
    Me.GroupBox1.Controls.Add(Me.numerNumOptProds)
    Me.GroupBox1.Controls.Add(Me.rbOptimalProds)
    Me.GroupBox1.Controls.Add(Me.rbWithNewProds)
    Me.GroupBox1.Controls.Add(Me.rbExistProdOnly)
    Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(272, 173)
    Me.GroupBox1.TabIndex = 53
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Market Share Simulations"
    '
    'rbOptimizeRevenue
    '
    Me.rbOptimizeRevenue.AutoSize = True
    Me.rbOptimizeRevenue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbOptimizeRevenue.Location = New System.Drawing.Point(18, 29)
    Me.rbOptimizeRevenue.Name = "rbOptimizeRevenue"
    Me.rbOptimizeRevenue.Size = New System.Drawing.Size(215, 17)
    Me.rbOptimizeRevenue.TabIndex = 47
    Me.rbOptimizeRevenue.Text = "Optimize for revenue (req. revenue data)"
    Me.rbOptimizeRevenue.UseVisualStyleBackColor = True
    '
    'numerNumOptProds
    '
    Me.numerNumOptProds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.numerNumOptProds.Location = New System.Drawing.Point(208, 74)
    Me.numerNumOptProds.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.numerNumOptProds.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.numerNumOptProds.Name = "numerNumOptProds"
    Me.numerNumOptProds.Size = New System.Drawing.Size(48, 20)
    Me.numerNumOptProds.TabIndex = 45
    Me.numerNumOptProds.Value = New Decimal(New Integer() {5, 0, 0, 0})
    '
    'rbOptimizeMarketShares
    '
    Me.rbOptimizeMarketShares.AutoSize = True
    Me.rbOptimizeMarketShares.Checked = True
    Me.rbOptimizeMarketShares.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbOptimizeMarketShares.Location = New System.Drawing.Point(18, 6)
    Me.rbOptimizeMarketShares.Name = "rbOptimizeMarketShares"
    Me.rbOptimizeMarketShares.Size = New System.Drawing.Size(150, 17)
    Me.rbOptimizeMarketShares.TabIndex = 46
    Me.rbOptimizeMarketShares.TabStop = True
    Me.rbOptimizeMarketShares.Text = "Optimized for market share"
    Me.rbOptimizeMarketShares.UseVisualStyleBackColor = True
    '
    'rbOptimalProds
    '
    Me.rbOptimalProds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbOptimalProds.Location = New System.Drawing.Point(16, 72)
    Me.rbOptimalProds.Name = "rbOptimalProds"
    Me.rbOptimalProds.Size = New System.Drawing.Size(216, 24)
    Me.rbOptimalProds.TabIndex = 2
    Me.rbOptimalProds.Text = "...With Optimal Product Profiles"
    '
    'chkInclusion
    '
    Me.chkInclusion.AutoSize = True
    Me.chkInclusion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkInclusion.Location = New System.Drawing.Point(18, 51)
    Me.chkInclusion.Name = "chkInclusion"
    Me.chkInclusion.Size = New System.Drawing.Size(186, 17)
    Me.chkInclusion.TabIndex = 29
    Me.chkInclusion.Text = "Specify levels to include in search"
    Me.chkInclusion.UseVisualStyleBackColor = True
    '
    'rbWithNewProds
    '
    Me.rbWithNewProds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbWithNewProds.Location = New System.Drawing.Point(16, 48)
    Me.rbWithNewProds.Name = "rbWithNewProds"
    Me.rbWithNewProds.Size = New System.Drawing.Size(216, 24)
    Me.rbWithNewProds.TabIndex = 1
    Me.rbWithNewProds.Text = "...With New Product Profiles (from set)"
    '
    'rbExistProdOnly
    '
    Me.rbExistProdOnly.Checked = True
    Me.rbExistProdOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbExistProdOnly.Location = New System.Drawing.Point(16, 24)
    Me.rbExistProdOnly.Name = "rbExistProdOnly"
    Me.rbExistProdOnly.Size = New System.Drawing.Size(216, 24)
    Me.rbExistProdOnly.TabIndex = 0
    Me.rbExistProdOnly.TabStop = True
    Me.rbExistProdOnly.Text = "Existing Product Profiles Only"
    '
    'chkSaveChoices
    '
    Me.chkSaveChoices.Location = New System.Drawing.Point(8, 380)
    Me.chkSaveChoices.Name = "chkSaveChoices"
    Me.chkSaveChoices.Size = New System.Drawing.Size(240, 24)
    Me.chkSaveChoices.TabIndex = 52
    Me.chkSaveChoices.Text = "Save choices in current spreadsheet"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.lblOptimize)
    Me.GroupBox3.Controls.Add(Me.tbOptimize)
    Me.GroupBox3.Controls.Add(Me.lblNextSteps)
    Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox3.Location = New System.Drawing.Point(288, 170)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(248, 201)
    Me.GroupBox3.TabIndex = 51
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Next Steps"
    '
    'lblOptimize
    '
    Me.lblOptimize.AutoSize = True
    Me.lblOptimize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOptimize.Location = New System.Drawing.Point(19, 99)
    Me.lblOptimize.Name = "lblOptimize"
    Me.lblOptimize.Size = New System.Drawing.Size(223, 13)
    Me.lblOptimize.TabIndex = 32
    Me.lblOptimize.Text = "Revenue (leftmost) or market share (rightmost)"
    Me.lblOptimize.Visible = False
    '
    'tbOptimize
    '
    Me.tbOptimize.Location = New System.Drawing.Point(136, 99)
    Me.tbOptimize.Maximum = 100
    Me.tbOptimize.Minimum = -100
    Me.tbOptimize.Name = "tbOptimize"
    Me.tbOptimize.Size = New System.Drawing.Size(104, 45)
    Me.tbOptimize.TabIndex = 31
    Me.tbOptimize.Value = 100
    Me.tbOptimize.Visible = False
    '
    'lblNextSteps
    '
    Me.lblNextSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNextSteps.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNextSteps.Location = New System.Drawing.Point(16, 32)
    Me.lblNextSteps.Name = "lblNextSteps"
    Me.lblNextSteps.Size = New System.Drawing.Size(224, 80)
    Me.lblNextSteps.TabIndex = 28
    Me.lblNextSteps.Text = "Next, you will be asked to select ranges for..."
    '
    'Label4
    '
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(8, 8)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(496, 32)
    Me.Label4.TabIndex = 50
    Me.Label4.Text = "Please select the options to run market share analysis for your conjoint study."
    '
    'Button7
    '
    Me.Button7.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Button7.Location = New System.Drawing.Point(456, 380)
    Me.Button7.Name = "Button7"
    Me.Button7.Size = New System.Drawing.Size(80, 24)
    Me.Button7.TabIndex = 48
    Me.Button7.Text = "&Next >"
    '
    'Button1
    '
    Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Button1.Location = New System.Drawing.Point(370, 380)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(80, 24)
    Me.Button1.TabIndex = 49
    Me.Button1.Text = "Cancel"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.lblBaseRevenue)
    Me.GroupBox2.Controls.Add(Me.txtBaseRevenue)
    Me.GroupBox2.Controls.Add(Me.chkMarketShares)
    Me.GroupBox2.Controls.Add(Me.chkFirsCol)
    Me.GroupBox2.Controls.Add(Me.chkLastCol)
    Me.GroupBox2.Controls.Add(Me.chkIncrRev)
    Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox2.Location = New System.Drawing.Point(8, 211)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(272, 161)
    Me.GroupBox2.TabIndex = 54
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Options"
    '
    'lblBaseRevenue
    '
    Me.lblBaseRevenue.AutoSize = True
    Me.lblBaseRevenue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblBaseRevenue.Location = New System.Drawing.Point(33, 51)
    Me.lblBaseRevenue.Name = "lblBaseRevenue"
    Me.lblBaseRevenue.Size = New System.Drawing.Size(155, 13)
    Me.lblBaseRevenue.TabIndex = 56
    Me.lblBaseRevenue.Text = "Unit Revenue for Base Product"
    Me.lblBaseRevenue.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'txtBaseRevenue
    '
    Me.txtBaseRevenue.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtBaseRevenue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtBaseRevenue.Location = New System.Drawing.Point(208, 49)
    Me.txtBaseRevenue.Name = "txtBaseRevenue"
    Me.txtBaseRevenue.Size = New System.Drawing.Size(59, 20)
    Me.txtBaseRevenue.TabIndex = 55
    Me.txtBaseRevenue.Text = "100"
    '
    'chkMarketShares
    '
    Me.chkMarketShares.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkMarketShares.Location = New System.Drawing.Point(16, 123)
    Me.chkMarketShares.Name = "chkMarketShares"
    Me.chkMarketShares.Size = New System.Drawing.Size(250, 32)
    Me.chkMarketShares.TabIndex = 54
    Me.chkMarketShares.Text = "Include Market Shares for Existing Product Profiles"
    '
    'chkFirsCol
    '
    Me.chkFirsCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkFirsCol.Location = New System.Drawing.Point(16, 74)
    Me.chkFirsCol.Name = "chkFirsCol"
    Me.chkFirsCol.Size = New System.Drawing.Size(248, 24)
    Me.chkFirsCol.TabIndex = 53
    Me.chkFirsCol.Text = "First column contains Respondents' Ids"
    '
    'chkLastCol
    '
    Me.chkLastCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkLastCol.Location = New System.Drawing.Point(16, 98)
    Me.chkLastCol.Name = "chkLastCol"
    Me.chkLastCol.Size = New System.Drawing.Size(248, 24)
    Me.chkLastCol.TabIndex = 52
    Me.chkLastCol.Text = "Last column contains Respondents' Weights"
    '
    'chkIncrRev
    '
    Me.chkIncrRev.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkIncrRev.Location = New System.Drawing.Point(16, 24)
    Me.chkIncrRev.Name = "chkIncrRev"
    Me.chkIncrRev.Size = New System.Drawing.Size(248, 24)
    Me.chkIncrRev.TabIndex = 51
    Me.chkIncrRev.Text = "Incremental Revenue Data"
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.rbLogit)
    Me.GroupBox4.Controls.Add(Me.rbAlphaRule)
    Me.GroupBox4.Controls.Add(Me.rbShareOfPref)
    Me.GroupBox4.Controls.Add(Me.rbFirstChoice)
    Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox4.Location = New System.Drawing.Point(288, 32)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(248, 128)
    Me.GroupBox4.TabIndex = 55
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Choice Rule"
    '
    'rbLogit
    '
    Me.rbLogit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbLogit.Location = New System.Drawing.Point(16, 96)
    Me.rbLogit.Name = "rbLogit"
    Me.rbLogit.Size = New System.Drawing.Size(216, 24)
    Me.rbLogit.TabIndex = 3
    Me.rbLogit.Text = "Logit Rule"
    '
    'rbAlphaRule
    '
    Me.rbAlphaRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbAlphaRule.Location = New System.Drawing.Point(16, 72)
    Me.rbAlphaRule.Name = "rbAlphaRule"
    Me.rbAlphaRule.Size = New System.Drawing.Size(216, 24)
    Me.rbAlphaRule.TabIndex = 2
    Me.rbAlphaRule.Text = "Alpha Rule (requires market shares)"
    '
    'rbShareOfPref
    '
    Me.rbShareOfPref.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbShareOfPref.Location = New System.Drawing.Point(16, 48)
    Me.rbShareOfPref.Name = "rbShareOfPref"
    Me.rbShareOfPref.Size = New System.Drawing.Size(216, 24)
    Me.rbShareOfPref.TabIndex = 1
    Me.rbShareOfPref.Text = "Share of Preference Rule"
    '
    'rbFirstChoice
    '
    Me.rbFirstChoice.Checked = True
    Me.rbFirstChoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rbFirstChoice.Location = New System.Drawing.Point(16, 24)
    Me.rbFirstChoice.Name = "rbFirstChoice"
    Me.rbFirstChoice.Size = New System.Drawing.Size(216, 24)
    Me.rbFirstChoice.TabIndex = 0
    Me.rbFirstChoice.TabStop = True
    Me.rbFirstChoice.Text = "First-Choice Rule"
    '
    'ErrorProvider1
    '
    Me.ErrorProvider1.ContainerControl = Me
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.rbOptimizeRevenue)
    Me.Panel1.Controls.Add(Me.rbOptimizeMarketShares)
    Me.Panel1.Controls.Add(Me.chkInclusion)
    Me.Panel1.Location = New System.Drawing.Point(16, 96)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(248, 70)
    Me.Panel1.TabIndex = 57
    '
    'frmAnalysisOpts
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(546, 412)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Button7)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.chkSaveChoices)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.HelpButton = True
    Me.HelpProvider4Me.SetHelpKeyword(Me, "Conjoint/Running_Analysis.htm")
    Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAnalysisOpts"
    Me.HelpProvider4Me.SetShowHelp(Me, True)
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Conjoint Analysis"
    Me.GroupBox1.ResumeLayout(False)
    CType(Me.numerNumOptProds, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    CType(Me.tbOptimize, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox4.ResumeLayout(False)
    CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

End Class
