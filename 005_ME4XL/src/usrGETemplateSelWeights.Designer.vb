Partial Class usrGETemplateSelWeights
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelItem As System.Windows.Forms.Label
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents GroupBoxLabel As System.Windows.Forms.GroupBox
    Friend WithEvents LabelExplanation As System.Windows.Forms.Label
    Friend WithEvents rd_MultipleSet As System.Windows.Forms.RadioButton
    Friend WithEvents rd_OneSet As System.Windows.Forms.RadioButton
    Friend WithEvents cmb_Items As System.Windows.Forms.ComboBox
    Friend WithEvents lst_Items As System.Windows.Forms.ListBox
    Friend WithEvents cmd_Add As System.Windows.Forms.Button
    Friend WithEvents cmd_Up As System.Windows.Forms.Button
    Friend WithEvents cmd_Down As System.Windows.Forms.Button
    Friend WithEvents cmd_Delete As System.Windows.Forms.Button
    Friend WithEvents grp_WeightSets As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grp_WeightSets = New System.Windows.Forms.GroupBox
        Me.cmb_Items = New System.Windows.Forms.ComboBox
        Me.cmd_Add = New System.Windows.Forms.Button
        Me.LabelItem = New System.Windows.Forms.Label
        Me.cmd_Delete = New System.Windows.Forms.Button
        Me.cmd_Down = New System.Windows.Forms.Button
        Me.cmd_Up = New System.Windows.Forms.Button
        Me.LabelItems = New System.Windows.Forms.Label
        Me.lst_Items = New System.Windows.Forms.ListBox
        Me.GroupBoxLabel = New System.Windows.Forms.GroupBox
        Me.rd_MultipleSet = New System.Windows.Forms.RadioButton
        Me.rd_OneSet = New System.Windows.Forms.RadioButton
        Me.LabelExplanation = New System.Windows.Forms.Label
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.grp_WeightSets.SuspendLayout()
        Me.GroupBoxLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_WeightSets
        '
        Me.grp_WeightSets.Controls.Add(Me.cmb_Items)
        Me.grp_WeightSets.Controls.Add(Me.cmd_Add)
        Me.grp_WeightSets.Controls.Add(Me.LabelItem)
        Me.grp_WeightSets.Controls.Add(Me.cmd_Delete)
        Me.grp_WeightSets.Controls.Add(Me.cmd_Down)
        Me.grp_WeightSets.Controls.Add(Me.cmd_Up)
        Me.grp_WeightSets.Controls.Add(Me.LabelItems)
        Me.grp_WeightSets.Controls.Add(Me.lst_Items)
        Me.grp_WeightSets.Enabled = False
        Me.grp_WeightSets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_WeightSets.Location = New System.Drawing.Point(8, 152)
        Me.grp_WeightSets.Name = "grp_WeightSets"
        Me.grp_WeightSets.Size = New System.Drawing.Size(288, 272)
        Me.grp_WeightSets.TabIndex = 2
        Me.grp_WeightSets.TabStop = False
        Me.grp_WeightSets.Text = "Weight Sets"
        '
        'cmb_Items
        '
        Me.cmb_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Items.Items.AddRange(New Object() {"Marketing weights", "Finance weights", "Sale weights", "Production weights", "Development weights", "Top Management weights"})
        Me.cmb_Items.Location = New System.Drawing.Point(16, 48)
        Me.cmb_Items.Name = "cmb_Items"
        Me.cmb_Items.Size = New System.Drawing.Size(256, 21)
        Me.cmb_Items.TabIndex = 1
        '
        'cmd_Add
        '
        Me.cmd_Add.Enabled = False
        Me.cmd_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Add.Location = New System.Drawing.Point(16, 72)
        Me.cmd_Add.Name = "cmd_Add"
        Me.cmd_Add.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Add.TabIndex = 2
        Me.cmd_Add.Text = "Add"
        '
        'LabelItem
        '
        Me.LabelItem.AutoSize = True
        Me.LabelItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem.Location = New System.Drawing.Point(16, 32)
        Me.LabelItem.Name = "LabelItem"
        Me.LabelItem.Size = New System.Drawing.Size(143, 13)
        Me.LabelItem.TabIndex = 0
        Me.LabelItem.Text = "Enter new Weight Set Label:"
        '
        'cmd_Delete
        '
        Me.cmd_Delete.Enabled = False
        Me.cmd_Delete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Delete.Location = New System.Drawing.Point(192, 240)
        Me.cmd_Delete.Name = "cmd_Delete"
        Me.cmd_Delete.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Delete.TabIndex = 7
        Me.cmd_Delete.Text = "Delete"
        '
        'cmd_Down
        '
        Me.cmd_Down.Enabled = False
        Me.cmd_Down.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Down.Location = New System.Drawing.Point(104, 240)
        Me.cmd_Down.Name = "cmd_Down"
        Me.cmd_Down.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Down.TabIndex = 6
        Me.cmd_Down.Text = "Down"
        '
        'cmd_Up
        '
        Me.cmd_Up.Enabled = False
        Me.cmd_Up.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Up.Location = New System.Drawing.Point(16, 240)
        Me.cmd_Up.Name = "cmd_Up"
        Me.cmd_Up.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Up.TabIndex = 5
        Me.cmd_Up.Text = "Up"
        '
        'LabelItems
        '
        Me.LabelItems.AutoSize = True
        Me.LabelItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItems.Location = New System.Drawing.Point(16, 104)
        Me.LabelItems.Name = "LabelItems"
        Me.LabelItems.Size = New System.Drawing.Size(96, 13)
        Me.LabelItems.TabIndex = 3
        Me.LabelItems.Text = "List of Weight Sets"
        '
        'lst_Items
        '
        Me.lst_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_Items.Location = New System.Drawing.Point(16, 120)
        Me.lst_Items.Name = "lst_Items"
        Me.lst_Items.Size = New System.Drawing.Size(256, 108)
        Me.lst_Items.TabIndex = 4
        '
        'GroupBoxLabel
        '
        Me.GroupBoxLabel.Controls.Add(Me.rd_MultipleSet)
        Me.GroupBoxLabel.Controls.Add(Me.rd_OneSet)
        Me.GroupBoxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxLabel.Location = New System.Drawing.Point(8, 64)
        Me.GroupBoxLabel.Name = "GroupBoxLabel"
        Me.GroupBoxLabel.Size = New System.Drawing.Size(288, 80)
        Me.GroupBoxLabel.TabIndex = 1
        Me.GroupBoxLabel.TabStop = False
        Me.GroupBoxLabel.Text = "Number of Weight Sets"
        '
        'rd_MultipleSet
        '
        Me.rd_MultipleSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rd_MultipleSet.Location = New System.Drawing.Point(16, 48)
        Me.rd_MultipleSet.Name = "rd_MultipleSet"
        Me.rd_MultipleSet.Size = New System.Drawing.Size(264, 24)
        Me.rd_MultipleSet.TabIndex = 1
        Me.rd_MultipleSet.Text = "Multiple sets of weights"
        '
        'rd_OneSet
        '
        Me.rd_OneSet.Checked = True
        Me.rd_OneSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rd_OneSet.Location = New System.Drawing.Point(16, 24)
        Me.rd_OneSet.Name = "rd_OneSet"
        Me.rd_OneSet.Size = New System.Drawing.Size(264, 24)
        Me.rd_OneSet.TabIndex = 0
        Me.rd_OneSet.TabStop = True
        Me.rd_OneSet.Text = "One set of weights"
        '
        'LabelExplanation
        '
        Me.LabelExplanation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExplanation.Location = New System.Drawing.Point(8, 8)
        Me.LabelExplanation.Name = "LabelExplanation"
        Me.LabelExplanation.Size = New System.Drawing.Size(288, 40)
        Me.LabelExplanation.TabIndex = 0
        Me.LabelExplanation.Text = "Please select whether the analysis will be run with one or multiple weight sets, " & _
            "and name the weight sets under consideration."
        '
        'usrGETemplateSelWeights
        '
        Me.Controls.Add(Me.grp_WeightSets)
        Me.Controls.Add(Me.GroupBoxLabel)
        Me.Controls.Add(Me.LabelExplanation)
        Me.HelpProvider4Me.SetHelpKeyword(Me, "GE/Create_Template/Weight_Sets.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "usrGETemplateSelWeights"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(304, 432)
        Me.grp_WeightSets.ResumeLayout(False)
        Me.grp_WeightSets.PerformLayout()
        Me.GroupBoxLabel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
