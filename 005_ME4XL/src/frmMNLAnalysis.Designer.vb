<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMNLAnalysis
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMNLAnalysis))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chk_GenerateConstants = New System.Windows.Forms.CheckBox()
        Me.chk_MoreAlternatives = New System.Windows.Forms.CheckBox()
        Me.chk_MoreCases = New System.Windows.Forms.CheckBox()
        Me.chk_RespIDColumn = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmd_Cancel = New System.Windows.Forms.Button()
        Me.cmd_Next = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.num_HoldoutPercent = New System.Windows.Forms.NumericUpDown()
        Me.rd_LastCase = New System.Windows.Forms.RadioButton()
        Me.rd_AsPercentage = New System.Windows.Forms.RadioButton()
        Me.num_SignificanceLevel = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chk_HoldOutSample = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.chk_SaveChoice = New System.Windows.Forms.CheckBox()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.grpEMopts = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.numRuns = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numRandSeed = New System.Windows.Forms.NumericUpDown()
        Me.numTObj = New System.Windows.Forms.NumericUpDown()
        Me.numTPar = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numTGrad = New System.Windows.Forms.NumericUpDown()
        Me.numTLog = New System.Windows.Forms.NumericUpDown()
        Me.numMsteps = New System.Windows.Forms.NumericUpDown()
        Me.numEsteps = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numLatentSegMax = New System.Windows.Forms.NumericUpDown()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.num_HoldoutPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_SignificanceLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.grpEMopts.SuspendLayout()
        CType(Me.numRuns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRandSeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTObj, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTPar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTGrad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMsteps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEsteps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numLatentSegMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chk_GenerateConstants)
        Me.GroupBox1.Controls.Add(Me.chk_MoreAlternatives)
        Me.GroupBox1.Controls.Add(Me.chk_MoreCases)
        Me.GroupBox1.Controls.Add(Me.chk_RespIDColumn)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 136)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Data"
        '
        'chk_GenerateConstants
        '
        Me.chk_GenerateConstants.Checked = True
        Me.chk_GenerateConstants.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_GenerateConstants.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.chk_GenerateConstants, "Multinomial_logit_analysis/Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.chk_GenerateConstants, System.Windows.Forms.HelpNavigator.Topic)
        Me.chk_GenerateConstants.Location = New System.Drawing.Point(16, 96)
        Me.chk_GenerateConstants.Name = "chk_GenerateConstants"
        Me.HelpProvider4Me.SetShowHelp(Me.chk_GenerateConstants, True)
        Me.chk_GenerateConstants.Size = New System.Drawing.Size(264, 24)
        Me.chk_GenerateConstants.TabIndex = 0
        Me.chk_GenerateConstants.Text = "Generate alternative-specific constants"
        Me.chk_GenerateConstants.UseVisualStyleBackColor = True
        '
        'chk_MoreAlternatives
        '
        Me.chk_MoreAlternatives.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_MoreAlternatives.Location = New System.Drawing.Point(16, 72)
        Me.chk_MoreAlternatives.Name = "chk_MoreAlternatives"
        Me.chk_MoreAlternatives.Size = New System.Drawing.Size(264, 24)
        Me.chk_MoreAlternatives.TabIndex = 2
        Me.chk_MoreAlternatives.Text = "More than 1 alternative per case"
        '
        'chk_MoreCases
        '
        Me.chk_MoreCases.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_MoreCases.Location = New System.Drawing.Point(16, 48)
        Me.chk_MoreCases.Name = "chk_MoreCases"
        Me.chk_MoreCases.Size = New System.Drawing.Size(264, 24)
        Me.chk_MoreCases.TabIndex = 1
        Me.chk_MoreCases.Text = "More than 1 case per respondent"
        '
        'chk_RespIDColumn
        '
        Me.chk_RespIDColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_RespIDColumn.Location = New System.Drawing.Point(16, 24)
        Me.chk_RespIDColumn.Name = "chk_RespIDColumn"
        Me.chk_RespIDColumn.Size = New System.Drawing.Size(264, 24)
        Me.chk_RespIDColumn.TabIndex = 0
        Me.chk_RespIDColumn.Text = "First column contains respondents' ids"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please select options for Customer Choice "
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(128, 456)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 6
        Me.cmd_Cancel.Text = "Cancel"
        '
        'cmd_Next
        '
        Me.cmd_Next.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_Next.Location = New System.Drawing.Point(216, 456)
        Me.cmd_Next.Name = "cmd_Next"
        Me.cmd_Next.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Next.TabIndex = 1
        Me.cmd_Next.Text = "&Next >"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.num_HoldoutPercent)
        Me.GroupBox3.Controls.Add(Me.rd_LastCase)
        Me.GroupBox3.Controls.Add(Me.rd_AsPercentage)
        Me.GroupBox3.Controls.Add(Me.num_SignificanceLevel)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.chk_HoldOutSample)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 176)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 128)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Options"
        '
        'num_HoldoutPercent
        '
        Me.num_HoldoutPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_HoldoutPercent.Location = New System.Drawing.Point(224, 74)
        Me.num_HoldoutPercent.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.num_HoldoutPercent.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_HoldoutPercent.Name = "num_HoldoutPercent"
        Me.num_HoldoutPercent.Size = New System.Drawing.Size(48, 20)
        Me.num_HoldoutPercent.TabIndex = 4
        Me.num_HoldoutPercent.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'rd_LastCase
        '
        Me.rd_LastCase.Enabled = False
        Me.rd_LastCase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rd_LastCase.Location = New System.Drawing.Point(32, 96)
        Me.rd_LastCase.Name = "rd_LastCase"
        Me.rd_LastCase.Size = New System.Drawing.Size(240, 24)
        Me.rd_LastCase.TabIndex = 5
        Me.rd_LastCase.Text = "Last case of each respondent"
        '
        'rd_AsPercentage
        '
        Me.rd_AsPercentage.Enabled = False
        Me.rd_AsPercentage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rd_AsPercentage.Location = New System.Drawing.Point(32, 72)
        Me.rd_AsPercentage.Name = "rd_AsPercentage"
        Me.rd_AsPercentage.Size = New System.Drawing.Size(192, 24)
        Me.rd_AsPercentage.TabIndex = 3
        Me.rd_AsPercentage.Text = "As a percentage of dataset (%)"
        '
        'num_SignificanceLevel
        '
        Me.num_SignificanceLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.num_SignificanceLevel.Location = New System.Drawing.Point(224, 24)
        Me.num_SignificanceLevel.Name = "num_SignificanceLevel"
        Me.num_SignificanceLevel.Size = New System.Drawing.Size(48, 20)
        Me.num_SignificanceLevel.TabIndex = 1
        Me.num_SignificanceLevel.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Significance level (%) :"
        '
        'chk_HoldOutSample
        '
        Me.chk_HoldOutSample.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_HoldOutSample.Location = New System.Drawing.Point(16, 48)
        Me.chk_HoldOutSample.Name = "chk_HoldOutSample"
        Me.chk_HoldOutSample.Size = New System.Drawing.Size(264, 24)
        Me.chk_HoldOutSample.TabIndex = 2
        Me.chk_HoldOutSample.Text = "Perform analysis on holdout sample"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(8, 372)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(288, 56)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Next Steps"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(16, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(270, 28)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Next, you will be asked to select Cell Range for Customer Choice Data."
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.btnAdvanced, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.btnAdvanced, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnAdvanced.Location = New System.Drawing.Point(8, 456)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.HelpProvider4Me.SetShowHelp(Me.btnAdvanced, True)
        Me.btnAdvanced.Size = New System.Drawing.Size(80, 23)
        Me.btnAdvanced.TabIndex = 5
        Me.btnAdvanced.Text = "Advanced >"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'chk_SaveChoice
        '
        Me.chk_SaveChoice.Location = New System.Drawing.Point(9, 430)
        Me.chk_SaveChoice.Name = "chk_SaveChoice"
        Me.chk_SaveChoice.Size = New System.Drawing.Size(259, 20)
        Me.chk_SaveChoice.TabIndex = 4
        Me.chk_SaveChoice.Text = "Save choices in current spreadsheet"
        '
        'grpEMopts
        '
        Me.grpEMopts.Controls.Add(Me.Label12)
        Me.grpEMopts.Controls.Add(Me.numRuns)
        Me.grpEMopts.Controls.Add(Me.Label11)
        Me.grpEMopts.Controls.Add(Me.numRandSeed)
        Me.grpEMopts.Controls.Add(Me.numTObj)
        Me.grpEMopts.Controls.Add(Me.numTPar)
        Me.grpEMopts.Controls.Add(Me.Label10)
        Me.grpEMopts.Controls.Add(Me.Label8)
        Me.grpEMopts.Controls.Add(Me.Label7)
        Me.grpEMopts.Controls.Add(Me.Label6)
        Me.grpEMopts.Controls.Add(Me.Label5)
        Me.grpEMopts.Controls.Add(Me.Label3)
        Me.grpEMopts.Controls.Add(Me.numTGrad)
        Me.grpEMopts.Controls.Add(Me.numTLog)
        Me.grpEMopts.Controls.Add(Me.numMsteps)
        Me.grpEMopts.Controls.Add(Me.numEsteps)
        Me.grpEMopts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.grpEMopts, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.grpEMopts, System.Windows.Forms.HelpNavigator.Topic)
        Me.grpEMopts.Location = New System.Drawing.Point(314, 176)
        Me.grpEMopts.Name = "grpEMopts"
        Me.HelpProvider4Me.SetShowHelp(Me.grpEMopts, True)
        Me.grpEMopts.Size = New System.Drawing.Size(292, 272)
        Me.grpEMopts.TabIndex = 9
        Me.grpEMopts.TabStop = False
        Me.grpEMopts.Text = "Latent Class Estimation Options"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label12, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label12, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label12.Location = New System.Drawing.Point(62, 208)
        Me.Label12.Name = "Label12"
        Me.HelpProvider4Me.SetShowHelp(Me.Label12, True)
        Me.Label12.Size = New System.Drawing.Size(79, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Number of runs"
        Me.ToolTip1.SetToolTip(Me.Label12, "Use with Random Seed=0 to avoid converging to a local minimum.")
        '
        'numRuns
        '
        Me.numRuns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.numRuns, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numRuns, System.Windows.Forms.HelpNavigator.Topic)
        Me.numRuns.Location = New System.Drawing.Point(144, 206)
        Me.numRuns.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numRuns.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRuns.Name = "numRuns"
        Me.HelpProvider4Me.SetShowHelp(Me.numRuns, True)
        Me.numRuns.Size = New System.Drawing.Size(86, 20)
        Me.numRuns.TabIndex = 14
        Me.numRuns.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label11, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label11, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label11.Location = New System.Drawing.Point(25, 232)
        Me.Label11.Name = "Label11"
        Me.HelpProvider4Me.SetShowHelp(Me.Label11, True)
        Me.Label11.Size = New System.Drawing.Size(130, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Random Seed (0 for timer)"
        Me.Label11.Visible = False
        '
        'numRandSeed
        '
        Me.numRandSeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.numRandSeed, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numRandSeed, System.Windows.Forms.HelpNavigator.Topic)
        Me.numRandSeed.Location = New System.Drawing.Point(161, 230)
        Me.numRandSeed.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numRandSeed.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRandSeed.Name = "numRandSeed"
        Me.HelpProvider4Me.SetShowHelp(Me.numRandSeed, True)
        Me.numRandSeed.Size = New System.Drawing.Size(69, 20)
        Me.numRandSeed.TabIndex = 12
        Me.numRandSeed.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRandSeed.Visible = False
        '
        'numTObj
        '
        Me.numTObj.DecimalPlaces = 14
        Me.numTObj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numTObj.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.HelpProvider4Me.SetHelpKeyword(Me.numTObj, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numTObj, System.Windows.Forms.HelpNavigator.Topic)
        Me.numTObj.Location = New System.Drawing.Point(144, 178)
        Me.numTObj.Name = "numTObj"
        Me.HelpProvider4Me.SetShowHelp(Me.numTObj, True)
        Me.numTObj.Size = New System.Drawing.Size(134, 20)
        Me.numTObj.TabIndex = 11
        Me.numTObj.Value = New Decimal(New Integer() {1, 0, 0, 196608})
        '
        'numTPar
        '
        Me.numTPar.DecimalPlaces = 14
        Me.numTPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numTPar.Increment = New Decimal(New Integer() {1, 0, 0, 262144})
        Me.HelpProvider4Me.SetHelpKeyword(Me.numTPar, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numTPar, System.Windows.Forms.HelpNavigator.Topic)
        Me.numTPar.Location = New System.Drawing.Point(144, 152)
        Me.numTPar.Name = "numTPar"
        Me.HelpProvider4Me.SetShowHelp(Me.numTPar, True)
        Me.numTPar.Size = New System.Drawing.Size(134, 20)
        Me.numTPar.TabIndex = 10
        Me.numTPar.Value = New Decimal(New Integer() {1, 0, 0, 262144})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label10, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label10, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label10.Location = New System.Drawing.Point(35, 180)
        Me.Label10.Name = "Label10"
        Me.HelpProvider4Me.SetShowHelp(Me.Label10, True)
        Me.Label10.Size = New System.Drawing.Size(99, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Objective tolerance"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label8, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label8, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label8.Location = New System.Drawing.Point(32, 154)
        Me.Label8.Name = "Label8"
        Me.HelpProvider4Me.SetShowHelp(Me.Label8, True)
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Parameter tolerance"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label7, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label7, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label7.Location = New System.Drawing.Point(40, 128)
        Me.Label7.Name = "Label7"
        Me.HelpProvider4Me.SetShowHelp(Me.Label7, True)
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Gradient tolerance"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label6, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label6, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label6.Location = New System.Drawing.Point(11, 102)
        Me.Label6.Name = "Label6"
        Me.HelpProvider4Me.SetShowHelp(Me.Label6, True)
        Me.Label6.Size = New System.Drawing.Size(123, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Log Likelihood tolerance"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label5, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label5, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label5.Location = New System.Drawing.Point(94, 76)
        Me.Label5.Name = "Label5"
        Me.HelpProvider4Me.SetShowHelp(Me.Label5, True)
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "M steps"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label3, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label3.Location = New System.Drawing.Point(96, 50)
        Me.Label3.Name = "Label3"
        Me.HelpProvider4Me.SetShowHelp(Me.Label3, True)
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "E steps"
        '
        'numTGrad
        '
        Me.numTGrad.DecimalPlaces = 14
        Me.numTGrad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numTGrad.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.HelpProvider4Me.SetHelpKeyword(Me.numTGrad, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numTGrad, System.Windows.Forms.HelpNavigator.Topic)
        Me.numTGrad.Location = New System.Drawing.Point(144, 126)
        Me.numTGrad.Name = "numTGrad"
        Me.HelpProvider4Me.SetShowHelp(Me.numTGrad, True)
        Me.numTGrad.Size = New System.Drawing.Size(134, 20)
        Me.numTGrad.TabIndex = 3
        Me.numTGrad.Value = New Decimal(New Integer() {1, 0, 0, 196608})
        '
        'numTLog
        '
        Me.numTLog.DecimalPlaces = 14
        Me.numTLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numTLog.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.HelpProvider4Me.SetHelpKeyword(Me.numTLog, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numTLog, System.Windows.Forms.HelpNavigator.Topic)
        Me.numTLog.Location = New System.Drawing.Point(144, 100)
        Me.numTLog.Name = "numTLog"
        Me.HelpProvider4Me.SetShowHelp(Me.numTLog, True)
        Me.numTLog.Size = New System.Drawing.Size(134, 20)
        Me.numTLog.TabIndex = 2
        Me.numTLog.Value = New Decimal(New Integer() {1, 0, 0, 196608})
        '
        'numMsteps
        '
        Me.numMsteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.numMsteps, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numMsteps, System.Windows.Forms.HelpNavigator.Topic)
        Me.numMsteps.Location = New System.Drawing.Point(144, 74)
        Me.numMsteps.Maximum = New Decimal(New Integer() {1500000, 0, 0, 0})
        Me.numMsteps.Name = "numMsteps"
        Me.HelpProvider4Me.SetShowHelp(Me.numMsteps, True)
        Me.numMsteps.Size = New System.Drawing.Size(134, 20)
        Me.numMsteps.TabIndex = 1
        Me.numMsteps.Value = New Decimal(New Integer() {1500, 0, 0, 0})
        '
        'numEsteps
        '
        Me.numEsteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.numEsteps, "Multinomial_Logit_Analysis\Running_Analysis_(advanced).htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numEsteps, System.Windows.Forms.HelpNavigator.Topic)
        Me.numEsteps.Location = New System.Drawing.Point(144, 48)
        Me.numEsteps.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.numEsteps.Name = "numEsteps"
        Me.HelpProvider4Me.SetShowHelp(Me.numEsteps, True)
        Me.numEsteps.Size = New System.Drawing.Size(134, 20)
        Me.numEsteps.TabIndex = 0
        Me.numEsteps.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.numLatentSegMax)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 312)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 57)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Latent Class Options"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 35)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Maximum number of segments in analysis"
        '
        'numLatentSegMax
        '
        Me.numLatentSegMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numLatentSegMax.Location = New System.Drawing.Point(224, 16)
        Me.numLatentSegMax.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numLatentSegMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numLatentSegMax.Name = "numLatentSegMax"
        Me.numLatentSegMax.Size = New System.Drawing.Size(48, 20)
        Me.numLatentSegMax.TabIndex = 9
        Me.numLatentSegMax.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'frmMNLAnalysis
        '
        Me.AcceptButton = Me.cmd_Next
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(618, 492)
        Me.Controls.Add(Me.btnAdvanced)
        Me.Controls.Add(Me.grpEMopts)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_Next)
        Me.Controls.Add(Me.chk_SaveChoice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_logit_analysis/Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMNLAnalysis"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Customer Choice Analysis"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.num_HoldoutPercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_SignificanceLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.grpEMopts.ResumeLayout(False)
        Me.grpEMopts.PerformLayout()
        CType(Me.numRuns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRandSeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTObj, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTPar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTGrad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMsteps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEsteps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.numLatentSegMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chk_MoreAlternatives As System.Windows.Forms.CheckBox
    Friend WithEvents chk_MoreCases As System.Windows.Forms.CheckBox
    Friend WithEvents chk_RespIDColumn As System.Windows.Forms.CheckBox
    Friend WithEvents rd_LastCase As System.Windows.Forms.RadioButton
    Friend WithEvents rd_AsPercentage As System.Windows.Forms.RadioButton
    Friend WithEvents chk_HoldOutSample As System.Windows.Forms.CheckBox
    Friend WithEvents num_SignificanceLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_SaveChoice As System.Windows.Forms.CheckBox
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_Next As System.Windows.Forms.Button
    Friend WithEvents num_HoldoutPercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numLatentSegMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents chk_GenerateConstants As System.Windows.Forms.CheckBox
    Friend WithEvents grpEMopts As System.Windows.Forms.GroupBox
    Friend WithEvents numEsteps As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTLog As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMsteps As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTGrad As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents numRandSeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTObj As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTPar As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents numRuns As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
End Class
