<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEstPrefPW
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNextSteps As System.Windows.Forms.Label
    Friend WithEvents chkFirstColumn As System.Windows.Forms.CheckBox
    Friend WithEvents rbRatings As System.Windows.Forms.RadioButton
    Friend WithEvents rbSelfExplicated As System.Windows.Forms.RadioButton
    Friend WithEvents chkSaveChoices As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrdering As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEstPrefPW))
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblNextSteps = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkOrdering = New System.Windows.Forms.CheckBox
        Me.chkFirstColumn = New System.Windows.Forms.CheckBox
        Me.rbRatings = New System.Windows.Forms.RadioButton
        Me.rbSelfExplicated = New System.Windows.Forms.RadioButton
        Me.chkSaveChoices = New System.Windows.Forms.CheckBox
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button7
        '
        Me.Button7.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button7.Location = New System.Drawing.Point(216, 376)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(80, 24)
        Me.Button7.TabIndex = 39
        Me.Button7.Text = "&Next >"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(128, 376)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 40
        Me.Button2.Text = "Cancel"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 40)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "Please select the options to estimate respondents' preference partworths."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblNextSteps)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 200)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox3.TabIndex = 43
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Next Steps"
        '
        'lblNextSteps
        '
        Me.lblNextSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextSteps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNextSteps.Location = New System.Drawing.Point(16, 24)
        Me.lblNextSteps.Name = "lblNextSteps"
        Me.lblNextSteps.Size = New System.Drawing.Size(264, 48)
        Me.lblNextSteps.TabIndex = 28
        Me.lblNextSteps.Text = "Next, you will be asked to select Cell Ranges for the Conjoint Study Design, Bund" & _
            "les and Respondents' Ratings."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkOrdering)
        Me.GroupBox2.Controls.Add(Me.chkFirstColumn)
        Me.GroupBox2.Controls.Add(Me.rbRatings)
        Me.GroupBox2.Controls.Add(Me.rbSelfExplicated)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 130)
        Me.GroupBox2.TabIndex = 44
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Conjoint Data"
        '
        'chkOrdering
        '
        Me.chkOrdering.AutoSize = True
        Me.chkOrdering.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOrdering.Location = New System.Drawing.Point(35, 75)
        Me.chkOrdering.Name = "chkOrdering"
        Me.chkOrdering.Size = New System.Drawing.Size(204, 17)
        Me.chkOrdering.TabIndex = 12
        Me.chkOrdering.Text = "Column for Force Preference Ordering"
        Me.chkOrdering.UseVisualStyleBackColor = True
        '
        'chkFirstColumn
        '
        Me.chkFirstColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFirstColumn.Location = New System.Drawing.Point(16, 98)
        Me.chkFirstColumn.Name = "chkFirstColumn"
        Me.chkFirstColumn.Size = New System.Drawing.Size(264, 24)
        Me.chkFirstColumn.TabIndex = 11
        Me.chkFirstColumn.Text = "First column contains respondents' ids"
        '
        'rbRatings
        '
        Me.rbRatings.Checked = True
        Me.rbRatings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRatings.Location = New System.Drawing.Point(16, 48)
        Me.rbRatings.Name = "rbRatings"
        Me.rbRatings.Size = New System.Drawing.Size(120, 24)
        Me.rbRatings.TabIndex = 10
        Me.rbRatings.TabStop = True
        Me.rbRatings.Text = "Ratings"
        '
        'rbSelfExplicated
        '
        Me.rbSelfExplicated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSelfExplicated.Location = New System.Drawing.Point(16, 24)
        Me.rbSelfExplicated.Name = "rbSelfExplicated"
        Me.rbSelfExplicated.Size = New System.Drawing.Size(128, 24)
        Me.rbSelfExplicated.TabIndex = 9
        Me.rbSelfExplicated.Text = "Self-Explicated"
        '
        'chkSaveChoices
        '
        Me.chkSaveChoices.Location = New System.Drawing.Point(8, 344)
        Me.chkSaveChoices.Name = "chkSaveChoices"
        Me.chkSaveChoices.Size = New System.Drawing.Size(288, 24)
        Me.chkSaveChoices.TabIndex = 45
        Me.chkSaveChoices.Text = "Save choices in current spreadsheet"
        '
        'frmEstPrefPW
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(306, 408)
        Me.Controls.Add(Me.chkSaveChoices)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Conjoint/Estimate_Preference_Partworths.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEstPrefPW"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Estimate Preference Partworths"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
