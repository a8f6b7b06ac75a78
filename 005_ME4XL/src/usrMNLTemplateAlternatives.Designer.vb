<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrMNLTemplateAlternatives
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
    Friend WithEvents LabelItem As System.Windows.Forms.Label
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents LabelExplanation As System.Windows.Forms.Label
    Friend WithEvents GroupBoxLabel As System.Windows.Forms.GroupBox
    Friend WithEvents grp_Alternatives As System.Windows.Forms.GroupBox
    Friend WithEvents txt_NewAlt As System.Windows.Forms.TextBox
    Friend WithEvents cmd_Delete As System.Windows.Forms.Button
    Friend WithEvents cmd_Down As System.Windows.Forms.Button
    Friend WithEvents cmd_Up As System.Windows.Forms.Button
    Friend WithEvents lst_Alternatives As System.Windows.Forms.ListBox
    Friend WithEvents cmd_Add As System.Windows.Forms.Button
    Friend WithEvents rd_MultipleSet As System.Windows.Forms.RadioButton
    Friend WithEvents rd_OneSet As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grp_Alternatives = New System.Windows.Forms.GroupBox
        Me.txt_NewAlt = New System.Windows.Forms.TextBox
        Me.cmd_Add = New System.Windows.Forms.Button
        Me.LabelItem = New System.Windows.Forms.Label
        Me.cmd_Delete = New System.Windows.Forms.Button
        Me.cmd_Down = New System.Windows.Forms.Button
        Me.cmd_Up = New System.Windows.Forms.Button
        Me.LabelItems = New System.Windows.Forms.Label
        Me.lst_Alternatives = New System.Windows.Forms.ListBox
        Me.LabelExplanation = New System.Windows.Forms.Label
        Me.GroupBoxLabel = New System.Windows.Forms.GroupBox
        Me.rd_MultipleSet = New System.Windows.Forms.RadioButton
        Me.rd_OneSet = New System.Windows.Forms.RadioButton
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.grp_Alternatives.SuspendLayout()
        Me.GroupBoxLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_Alternatives
        '
        Me.grp_Alternatives.Controls.Add(Me.txt_NewAlt)
        Me.grp_Alternatives.Controls.Add(Me.cmd_Add)
        Me.grp_Alternatives.Controls.Add(Me.LabelItem)
        Me.grp_Alternatives.Controls.Add(Me.cmd_Delete)
        Me.grp_Alternatives.Controls.Add(Me.cmd_Down)
        Me.grp_Alternatives.Controls.Add(Me.cmd_Up)
        Me.grp_Alternatives.Controls.Add(Me.LabelItems)
        Me.grp_Alternatives.Controls.Add(Me.lst_Alternatives)
        Me.grp_Alternatives.Enabled = False
        Me.grp_Alternatives.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_Alternatives.Location = New System.Drawing.Point(4, 152)
        Me.grp_Alternatives.Name = "grp_Alternatives"
        Me.grp_Alternatives.Size = New System.Drawing.Size(288, 216)
        Me.grp_Alternatives.TabIndex = 49
        Me.grp_Alternatives.TabStop = False
        Me.grp_Alternatives.Text = "Alternatives"
        '
        'txt_NewAlt
        '
        Me.txt_NewAlt.Location = New System.Drawing.Point(16, 48)
        Me.txt_NewAlt.Name = "txt_NewAlt"
        Me.txt_NewAlt.Size = New System.Drawing.Size(168, 20)
        Me.txt_NewAlt.TabIndex = 23
        Me.txt_NewAlt.Text = ""
        '
        'cmd_Add
        '
        Me.cmd_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Add.Location = New System.Drawing.Point(192, 48)
        Me.cmd_Add.Name = "cmd_Add"
        Me.cmd_Add.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Add.TabIndex = 22
        Me.cmd_Add.Text = "Add"
        '
        'LabelItem
        '
        Me.LabelItem.AutoSize = True
        Me.LabelItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem.Location = New System.Drawing.Point(16, 32)
        Me.LabelItem.Name = "LabelItem"
        Me.LabelItem.Size = New System.Drawing.Size(146, 16)
        Me.LabelItem.TabIndex = 20
        Me.LabelItem.Text = "Enter new Alternative Label:"
        '
        'cmd_Delete
        '
        Me.cmd_Delete.Enabled = False
        Me.cmd_Delete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Delete.Location = New System.Drawing.Point(192, 184)
        Me.cmd_Delete.Name = "cmd_Delete"
        Me.cmd_Delete.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Delete.TabIndex = 18
        Me.cmd_Delete.Text = "Delete"
        '
        'cmd_Down
        '
        Me.cmd_Down.Enabled = False
        Me.cmd_Down.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Down.Location = New System.Drawing.Point(104, 184)
        Me.cmd_Down.Name = "cmd_Down"
        Me.cmd_Down.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Down.TabIndex = 17
        Me.cmd_Down.Text = "Down"
        '
        'cmd_Up
        '
        Me.cmd_Up.Enabled = False
        Me.cmd_Up.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Up.Location = New System.Drawing.Point(16, 184)
        Me.cmd_Up.Name = "cmd_Up"
        Me.cmd_Up.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Up.TabIndex = 16
        Me.cmd_Up.Text = "Up"
        '
        'LabelItems
        '
        Me.LabelItems.AutoSize = True
        Me.LabelItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItems.Location = New System.Drawing.Point(16, 80)
        Me.LabelItems.Name = "LabelItems"
        Me.LabelItems.Size = New System.Drawing.Size(97, 16)
        Me.LabelItems.TabIndex = 12
        Me.LabelItems.Text = "List of Alternatives"
        '
        'lst_Alternatives
        '
        Me.lst_Alternatives.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_Alternatives.Location = New System.Drawing.Point(16, 96)
        Me.lst_Alternatives.Name = "lst_Alternatives"
        Me.lst_Alternatives.Size = New System.Drawing.Size(256, 82)
        Me.lst_Alternatives.TabIndex = 11
        '
        'LabelExplanation
        '
        Me.LabelExplanation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExplanation.Location = New System.Drawing.Point(8, 8)
        Me.LabelExplanation.Name = "LabelExplanation"
        Me.LabelExplanation.Size = New System.Drawing.Size(288, 40)
        Me.LabelExplanation.TabIndex = 48
        Me.LabelExplanation.Text = "Please select whether the analysis will be performed on one or multiple alternati" & _
            "ves."
        '
        'GroupBoxLabel
        '
        Me.GroupBoxLabel.Controls.Add(Me.rd_MultipleSet)
        Me.GroupBoxLabel.Controls.Add(Me.rd_OneSet)
        Me.GroupBoxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxLabel.Location = New System.Drawing.Point(4, 64)
        Me.GroupBoxLabel.Name = "GroupBoxLabel"
        Me.GroupBoxLabel.Size = New System.Drawing.Size(288, 80)
        Me.GroupBoxLabel.TabIndex = 50
        Me.GroupBoxLabel.TabStop = False
        Me.GroupBoxLabel.Text = "Number of alternatives"
        '
        'rd_MultipleSet
        '
        Me.rd_MultipleSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rd_MultipleSet.Location = New System.Drawing.Point(16, 48)
        Me.rd_MultipleSet.Name = "rd_MultipleSet"
        Me.rd_MultipleSet.Size = New System.Drawing.Size(264, 24)
        Me.rd_MultipleSet.TabIndex = 1
        Me.rd_MultipleSet.Text = "Multiple alternatives (e.g., buy one out of many)"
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
        Me.rd_OneSet.Text = "One alternative (e.g., buy or not buy)"
        '
        'usrMNLTempateAlternatives
        '
        Me.Controls.Add(Me.grp_Alternatives)
        Me.Controls.Add(Me.LabelExplanation)
        Me.Controls.Add(Me.GroupBoxLabel)
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Entering_Template_Alternatives.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "usrMNLTempateAlternatives"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(304, 432)
        Me.grp_Alternatives.ResumeLayout(False)
        Me.GroupBoxLabel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
