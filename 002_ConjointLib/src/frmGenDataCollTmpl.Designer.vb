<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenDataCollTmpl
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenDataCollTmpl))
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.linkWhatIsThis = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rbRatings = New System.Windows.Forms.RadioButton()
        Me.rbSelfExplicated = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbIncludeOrdering = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numerNumResp = New System.Windows.Forms.NumericUpDown()
        Me.chkSaveChoices = New System.Windows.Forms.CheckBox()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numerNumResp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button7
        '
        Me.Button7.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button7.Location = New System.Drawing.Point(216, 400)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(80, 24)
        Me.Button7.TabIndex = 24
        Me.Button7.Text = "&Next >"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(130, 400)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 26
        Me.Button2.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Please select the options to generate a data collection template for your conjoint study."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.linkWhatIsThis)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 72)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'linkWhatIsThis
        '
        Me.linkWhatIsThis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linkWhatIsThis.Location = New System.Drawing.Point(176, 48)
        Me.linkWhatIsThis.Name = "linkWhatIsThis"
        Me.linkWhatIsThis.Size = New System.Drawing.Size(96, 16)
        Me.linkWhatIsThis.TabIndex = 29
        Me.linkWhatIsThis.TabStop = True
        Me.linkWhatIsThis.Text = "(what is this?)"
        Me.linkWhatIsThis.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 32)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Next, you will be asked to select the Cell Range for the Conjoint Study Design."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbIncludeOrdering)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.rbRatings)
        Me.GroupBox2.Controls.Add(Me.rbSelfExplicated)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 138)
        Me.GroupBox2.TabIndex = 31
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Method"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label5.Location = New System.Drawing.Point(32, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(248, 32)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "(If you choose Ratings, appropriate bundles will be generated automatically)"
        '
        'rbRatings
        '
        Me.rbRatings.Checked = True
        Me.rbRatings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRatings.Location = New System.Drawing.Point(16, 48)
        Me.rbRatings.Name = "rbRatings"
        Me.rbRatings.Size = New System.Drawing.Size(208, 24)
        Me.rbRatings.TabIndex = 10
        Me.rbRatings.TabStop = True
        Me.rbRatings.Text = "Ratings"
        '
        'rbSelfExplicated
        '
        Me.rbSelfExplicated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSelfExplicated.Location = New System.Drawing.Point(16, 24)
        Me.rbSelfExplicated.Name = "rbSelfExplicated"
        Me.rbSelfExplicated.Size = New System.Drawing.Size(208, 24)
        Me.rbSelfExplicated.TabIndex = 9
        Me.rbSelfExplicated.Text = "Self-Explicated"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.numerNumResp)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 208)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 64)
        Me.GroupBox1.TabIndex = 32
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Survey"
        '
        'cbIncludeOrdering
        '
        Me.cbIncludeOrdering.AutoSize = True
        Me.cbIncludeOrdering.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbIncludeOrdering.Location = New System.Drawing.Point(35, 75)
        Me.cbIncludeOrdering.Name = "cbIncludeOrdering"
        Me.cbIncludeOrdering.Size = New System.Drawing.Size(204, 17)
        Me.cbIncludeOrdering.TabIndex = 46
        Me.cbIncludeOrdering.Text = "Column for Force Preference Ordering"
        Me.cbIncludeOrdering.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Number of respondents"
        '
        'numerNumResp
        '
        Me.numerNumResp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numerNumResp.Location = New System.Drawing.Point(224, 32)
        Me.numerNumResp.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.numerNumResp.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numerNumResp.Name = "numerNumResp"
        Me.numerNumResp.Size = New System.Drawing.Size(48, 20)
        Me.numerNumResp.TabIndex = 45
        Me.numerNumResp.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkSaveChoices
        '
        Me.chkSaveChoices.Location = New System.Drawing.Point(8, 368)
        Me.chkSaveChoices.Name = "chkSaveChoices"
        Me.chkSaveChoices.Size = New System.Drawing.Size(288, 24)
        Me.chkSaveChoices.TabIndex = 38
        Me.chkSaveChoices.Text = "Save choices in current spreadsheet"
        '
        'frmGenDataCollTmpl
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(306, 434)
        Me.Controls.Add(Me.chkSaveChoices)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Conjoint/Create_Data_Collection_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGenDataCollTmpl"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Conjoint Data Collection Template"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numerNumResp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents linkWhatIsThis As System.Windows.Forms.LinkLabel
    Friend WithEvents chkSaveChoices As System.Windows.Forms.CheckBox
    Friend WithEvents numerNumResp As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbRatings As System.Windows.Forms.RadioButton
    Friend WithEvents rbSelfExplicated As System.Windows.Forms.RadioButton
    Friend WithEvents cbIncludeOrdering As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
End Class
