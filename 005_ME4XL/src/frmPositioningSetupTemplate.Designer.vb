<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPositioningSetupTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents grpRespondents As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numBrands As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbMapBoth As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapPreference As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapPerceptual As System.Windows.Forms.RadioButton
    Friend WithEvents numAttributes As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbIndividualMatrices As System.Windows.Forms.CheckBox
    Friend WithEvents numResponses As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents chkSegmentationData As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPositioningSetupTemplate))
        Me.grpRespondents = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbIndividualMatrices = New System.Windows.Forms.CheckBox()
        Me.numResponses = New System.Windows.Forms.NumericUpDown()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.numBrands = New System.Windows.Forms.NumericUpDown()
        Me.rbMapBoth = New System.Windows.Forms.RadioButton()
        Me.rbMapPreference = New System.Windows.Forms.RadioButton()
        Me.rbMapPerceptual = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numAttributes = New System.Windows.Forms.NumericUpDown()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.chkSegmentationData = New System.Windows.Forms.CheckBox()
        Me.grpRespondents.SuspendLayout()
        CType(Me.numResponses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numBrands, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRespondents
        '
        Me.grpRespondents.Controls.Add(Me.chkSegmentationData)
        Me.grpRespondents.Controls.Add(Me.Label5)
        Me.grpRespondents.Controls.Add(Me.Label3)
        Me.grpRespondents.Controls.Add(Me.cbIndividualMatrices)
        Me.grpRespondents.Controls.Add(Me.numResponses)
        Me.grpRespondents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.grpRespondents, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.grpRespondents, System.Windows.Forms.HelpNavigator.Topic)
        Me.grpRespondents.Location = New System.Drawing.Point(8, 288)
        Me.grpRespondents.Name = "grpRespondents"
        Me.HelpProvider4Me.SetShowHelp(Me.grpRespondents, True)
        Me.grpRespondents.Size = New System.Drawing.Size(312, 154)
        Me.grpRespondents.TabIndex = 3
        Me.grpRespondents.TabStop = False
        Me.grpRespondents.Text = "Respondents"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.GrayText
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label5, "Positioning/Respondents_Matrices.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label5, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label5.Location = New System.Drawing.Point(32, 85)
        Me.Label5.Name = "Label5"
        Me.HelpProvider4Me.SetShowHelp(Me.Label5, True)
        Me.Label5.Size = New System.Drawing.Size(272, 40)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "(Useful if you collect your data manually from a survey. Once the template is gen" & _
            "erated, formulas will not be updated if you add respondents)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label3, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label3.Location = New System.Drawing.Point(16, 34)
        Me.Label3.Name = "Label3"
        Me.HelpProvider4Me.SetShowHelp(Me.Label3, True)
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Number of respondents"
        '
        'cbIndividualMatrices
        '
        Me.cbIndividualMatrices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.cbIndividualMatrices, "Positioning/Respondents_Matrices.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.cbIndividualMatrices, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbIndividualMatrices.Location = New System.Drawing.Point(16, 64)
        Me.cbIndividualMatrices.Name = "cbIndividualMatrices"
        Me.HelpProvider4Me.SetShowHelp(Me.cbIndividualMatrices, True)
        Me.cbIndividualMatrices.Size = New System.Drawing.Size(280, 24)
        Me.cbIndividualMatrices.TabIndex = 15
        Me.cbIndividualMatrices.Text = "Include individual respondents' matrices"
        '
        'numResponses
        '
        Me.numResponses.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.numResponses, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numResponses, System.Windows.Forms.HelpNavigator.Topic)
        Me.numResponses.Location = New System.Drawing.Point(232, 32)
        Me.numResponses.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.numResponses.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numResponses.Name = "numResponses"
        Me.HelpProvider4Me.SetShowHelp(Me.numResponses, True)
        Me.numResponses.Size = New System.Drawing.Size(64, 20)
        Me.numResponses.TabIndex = 14
        Me.numResponses.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(240, 448)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(312, 48)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Please select the options, types and size of data necessary to design your positi" & _
            "oning analysis template."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numBrands)
        Me.GroupBox1.Controls.Add(Me.rbMapBoth)
        Me.GroupBox1.Controls.Add(Me.rbMapPreference)
        Me.GroupBox1.Controls.Add(Me.rbMapPerceptual)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.GroupBox1, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.Topic)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider4Me.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(312, 144)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'numBrands
        '
        Me.HelpProvider4Me.SetHelpKeyword(Me.numBrands, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numBrands, System.Windows.Forms.HelpNavigator.Topic)
        Me.numBrands.Location = New System.Drawing.Point(232, 32)
        Me.numBrands.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.numBrands.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numBrands.Name = "numBrands"
        Me.HelpProvider4Me.SetShowHelp(Me.numBrands, True)
        Me.numBrands.Size = New System.Drawing.Size(64, 20)
        Me.numBrands.TabIndex = 5
        Me.numBrands.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'rbMapBoth
        '
        Me.rbMapBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapBoth, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapBoth, System.Windows.Forms.HelpNavigator.Topic)
        Me.rbMapBoth.Location = New System.Drawing.Point(16, 112)
        Me.rbMapBoth.Name = "rbMapBoth"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapBoth, True)
        Me.rbMapBoth.Size = New System.Drawing.Size(280, 24)
        Me.rbMapBoth.TabIndex = 11
        Me.rbMapBoth.Text = "Perceptual AND preference data"
        '
        'rbMapPreference
        '
        Me.rbMapPreference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapPreference, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapPreference, System.Windows.Forms.HelpNavigator.Topic)
        Me.rbMapPreference.Location = New System.Drawing.Point(16, 88)
        Me.rbMapPreference.Name = "rbMapPreference"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapPreference, True)
        Me.rbMapPreference.Size = New System.Drawing.Size(280, 24)
        Me.rbMapPreference.TabIndex = 10
        Me.rbMapPreference.Text = "Preference data only"
        '
        'rbMapPerceptual
        '
        Me.rbMapPerceptual.Checked = True
        Me.rbMapPerceptual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapPerceptual, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapPerceptual, System.Windows.Forms.HelpNavigator.Topic)
        Me.rbMapPerceptual.Location = New System.Drawing.Point(16, 64)
        Me.rbMapPerceptual.Name = "rbMapPerceptual"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapPerceptual, True)
        Me.rbMapPerceptual.Size = New System.Drawing.Size(280, 24)
        Me.rbMapPerceptual.TabIndex = 9
        Me.rbMapPerceptual.TabStop = True
        Me.rbMapPerceptual.Text = "Perceptual data only"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label1, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.HelpProvider4Me.SetShowHelp(Me.Label1, True)
        Me.Label1.Size = New System.Drawing.Size(163, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of columns (e.g., brands)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(152, 448)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.numAttributes)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.GroupBox3, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.Topic)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider4Me.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(312, 64)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Perceptual data"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label2, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Label2.Location = New System.Drawing.Point(16, 34)
        Me.Label2.Name = "Label2"
        Me.HelpProvider4Me.SetShowHelp(Me.Label2, True)
        Me.Label2.Size = New System.Drawing.Size(157, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Number of rows (e.g., attributes)"
        '
        'numAttributes
        '
        Me.HelpProvider4Me.SetHelpKeyword(Me.numAttributes, "Positioning\Positioning_Data_Types.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.numAttributes, System.Windows.Forms.HelpNavigator.Topic)
        Me.numAttributes.Location = New System.Drawing.Point(232, 32)
        Me.numAttributes.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.numAttributes.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numAttributes.Name = "numAttributes"
        Me.HelpProvider4Me.SetShowHelp(Me.numAttributes, True)
        Me.numAttributes.Size = New System.Drawing.Size(64, 20)
        Me.numAttributes.TabIndex = 13
        Me.numAttributes.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'HelpProvider4Me
        '
        Me.HelpProvider4Me.HelpNamespace = ""
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'chkSegmentationData
        '
        Me.chkSegmentationData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider4Me.SetHelpKeyword(Me.chkSegmentationData, "Positioning/Respondents_Matrices.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.chkSegmentationData, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkSegmentationData.Location = New System.Drawing.Point(16, 124)
        Me.chkSegmentationData.Name = "chkSegmentationData"
        Me.HelpProvider4Me.SetShowHelp(Me.chkSegmentationData, True)
        Me.chkSegmentationData.Size = New System.Drawing.Size(280, 24)
        Me.chkSegmentationData.TabIndex = 27
        Me.chkSegmentationData.Text = "Include Segmentation Column"
        '
        'frmPositioningSetupTemplate
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(328, 485)
        Me.Controls.Add(Me.grpRespondents)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Positioning\Create_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPositioningSetupTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Positioning Template"
        Me.grpRespondents.ResumeLayout(False)
        Me.grpRespondents.PerformLayout()
        CType(Me.numResponses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numBrands, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
