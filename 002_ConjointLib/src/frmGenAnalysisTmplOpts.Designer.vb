<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenAnalysisTmplOpts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenAnalysisTmplOpts))
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkSaveChoices = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkInclusion = New System.Windows.Forms.CheckBox()
        Me.lblBaseRevenue = New System.Windows.Forms.Label()
        Me.txtBaseRevenue = New System.Windows.Forms.TextBox()
        Me.chkFirstColumn = New System.Windows.Forms.CheckBox()
        Me.chkAlphaRule = New System.Windows.Forms.CheckBox()
        Me.chkRespondentsWeights = New System.Windows.Forms.CheckBox()
        Me.chkNewProductProfiles = New System.Windows.Forms.CheckBox()
        Me.chkExistingProductProfiles = New System.Windows.Forms.CheckBox()
        Me.chkRevenuePotentials = New System.Windows.Forms.CheckBox()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button7
        '
        Me.Button7.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button7.Location = New System.Drawing.Point(259, 453)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(96, 28)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "&Next >"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(154, 453)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 28)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(345, 37)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Please select the options to generate an analysis template for your conjoint study."
        '
        'chkSaveChoices
        '
        Me.chkSaveChoices.Location = New System.Drawing.Point(10, 416)
        Me.chkSaveChoices.Name = "chkSaveChoices"
        Me.chkSaveChoices.Size = New System.Drawing.Size(345, 28)
        Me.chkSaveChoices.TabIndex = 7
        Me.chkSaveChoices.Text = "Save choices in current spreadsheet"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(10, 333)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(345, 77)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(19, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(317, 37)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Next, you will be asked to select ranges for the Conjoint Study Design and Preference Partworths."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkInclusion)
        Me.GroupBox1.Controls.Add(Me.lblBaseRevenue)
        Me.GroupBox1.Controls.Add(Me.txtBaseRevenue)
        Me.GroupBox1.Controls.Add(Me.chkFirstColumn)
        Me.GroupBox1.Controls.Add(Me.chkAlphaRule)
        Me.GroupBox1.Controls.Add(Me.chkRespondentsWeights)
        Me.GroupBox1.Controls.Add(Me.chkNewProductProfiles)
        Me.GroupBox1.Controls.Add(Me.chkExistingProductProfiles)
        Me.GroupBox1.Controls.Add(Me.chkRevenuePotentials)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 253)
        Me.GroupBox1.TabIndex = 47
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkInclusion
        '
        Me.chkInclusion.AutoSize = True
        Me.chkInclusion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInclusion.Location = New System.Drawing.Point(19, 179)
        Me.chkInclusion.Name = "chkInclusion"
        Me.chkInclusion.Size = New System.Drawing.Size(226, 21)
        Me.chkInclusion.TabIndex = 31
        Me.chkInclusion.Text = "Restrictions on Attribute Levels"
        Me.chkInclusion.UseVisualStyleBackColor = True
        '
        'lblBaseRevenue
        '
        Me.lblBaseRevenue.AutoSize = True
        Me.lblBaseRevenue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseRevenue.Location = New System.Drawing.Point(35, 154)
        Me.lblBaseRevenue.Name = "lblBaseRevenue"
        Me.lblBaseRevenue.Size = New System.Drawing.Size(204, 17)
        Me.lblBaseRevenue.TabIndex = 8
        Me.lblBaseRevenue.Text = "Unit Revenue for Base Product"
        Me.lblBaseRevenue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtBaseRevenue
        '
        Me.txtBaseRevenue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBaseRevenue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBaseRevenue.Location = New System.Drawing.Point(249, 151)
        Me.txtBaseRevenue.Name = "txtBaseRevenue"
        Me.txtBaseRevenue.Size = New System.Drawing.Size(77, 23)
        Me.txtBaseRevenue.TabIndex = 7
        Me.txtBaseRevenue.Text = "100"
        '
        'chkFirstColumn
        '
        Me.chkFirstColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFirstColumn.Location = New System.Drawing.Point(19, 219)
        Me.chkFirstColumn.Name = "chkFirstColumn"
        Me.chkFirstColumn.Size = New System.Drawing.Size(288, 28)
        Me.chkFirstColumn.TabIndex = 6
        Me.chkFirstColumn.Text = "First column contains respondents' ids"
        '
        'chkAlphaRule
        '
        Me.chkAlphaRule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlphaRule.Location = New System.Drawing.Point(38, 61)
        Me.chkAlphaRule.Name = "chkAlphaRule"
        Me.chkAlphaRule.Size = New System.Drawing.Size(298, 28)
        Me.chkAlphaRule.TabIndex = 2
        Me.chkAlphaRule.Text = "With Market Shares Information (alpha rule)"
        '
        'chkRespondentsWeights
        '
        Me.chkRespondentsWeights.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRespondentsWeights.Location = New System.Drawing.Point(19, 197)
        Me.chkRespondentsWeights.Name = "chkRespondentsWeights"
        Me.chkRespondentsWeights.Size = New System.Drawing.Size(317, 27)
        Me.chkRespondentsWeights.TabIndex = 5
        Me.chkRespondentsWeights.Text = "Respondents' Weights"
        '
        'chkNewProductProfiles
        '
        Me.chkNewProductProfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNewProductProfiles.Location = New System.Drawing.Point(19, 89)
        Me.chkNewProductProfiles.Name = "chkNewProductProfiles"
        Me.chkNewProductProfiles.Size = New System.Drawing.Size(317, 28)
        Me.chkNewProductProfiles.TabIndex = 3
        Me.chkNewProductProfiles.Text = "New Product Profiles"
        '
        'chkExistingProductProfiles
        '
        Me.chkExistingProductProfiles.Checked = True
        Me.chkExistingProductProfiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExistingProductProfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExistingProductProfiles.Location = New System.Drawing.Point(19, 28)
        Me.chkExistingProductProfiles.Name = "chkExistingProductProfiles"
        Me.chkExistingProductProfiles.Size = New System.Drawing.Size(317, 27)
        Me.chkExistingProductProfiles.TabIndex = 1
        Me.chkExistingProductProfiles.Text = "Existing Product Profiles"
        '
        'chkRevenuePotentials
        '
        Me.chkRevenuePotentials.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRevenuePotentials.Location = New System.Drawing.Point(19, 117)
        Me.chkRevenuePotentials.Name = "chkRevenuePotentials"
        Me.chkRevenuePotentials.Size = New System.Drawing.Size(221, 27)
        Me.chkRevenuePotentials.TabIndex = 4
        Me.chkRevenuePotentials.Text = "Incremental Revenue Potentials"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmGenAnalysisTmplOpts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(391, 485)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkSaveChoices)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ConjointConjoint_Analysis_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGenAnalysisTmplOpts"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Conjoint Analysis Template"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlphaRule As System.Windows.Forms.CheckBox
    Friend WithEvents chkRespondentsWeights As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewProductProfiles As System.Windows.Forms.CheckBox
    Friend WithEvents chkExistingProductProfiles As System.Windows.Forms.CheckBox
    Friend WithEvents chkRevenuePotentials As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveChoices As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents lblBaseRevenue As System.Windows.Forms.Label
    Friend WithEvents txtBaseRevenue As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents chkInclusion As System.Windows.Forms.CheckBox
    Friend WithEvents chkFirstColumn As System.Windows.Forms.CheckBox
End Class
