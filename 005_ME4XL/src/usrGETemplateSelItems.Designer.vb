<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrGETemplateSelItems
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents GroupBoxLabel As System.Windows.Forms.GroupBox
    Friend WithEvents cmd_Add As System.Windows.Forms.Button
    Friend WithEvents cmd_Delete As System.Windows.Forms.Button
    Friend WithEvents cmd_Down As System.Windows.Forms.Button
    Friend WithEvents cmd_Up As System.Windows.Forms.Button
    Friend WithEvents lbl_Explanation As System.Windows.Forms.Label
    Friend WithEvents grp_Items As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Item As System.Windows.Forms.Label
    Friend WithEvents lbl_ListItems As System.Windows.Forms.Label
    Friend WithEvents lst_Items As System.Windows.Forms.ListBox
    Friend WithEvents txt_Items As System.Windows.Forms.TextBox
    Friend WithEvents txt_ItemType As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxLabel = New System.Windows.Forms.GroupBox()
        Me.txt_ItemType = New System.Windows.Forms.TextBox()
        Me.grp_Items = New System.Windows.Forms.GroupBox()
        Me.txt_Items = New System.Windows.Forms.TextBox()
        Me.cmd_Add = New System.Windows.Forms.Button()
        Me.lbl_Item = New System.Windows.Forms.Label()
        Me.cmd_Delete = New System.Windows.Forms.Button()
        Me.cmd_Down = New System.Windows.Forms.Button()
        Me.cmd_Up = New System.Windows.Forms.Button()
        Me.lbl_ListItems = New System.Windows.Forms.Label()
        Me.lst_Items = New System.Windows.Forms.ListBox()
        Me.lbl_Explanation = New System.Windows.Forms.Label()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.GroupBoxLabel.SuspendLayout()
        Me.grp_Items.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxLabel
        '
        Me.GroupBoxLabel.Controls.Add(Me.txt_ItemType)
        Me.GroupBoxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxLabel.Location = New System.Drawing.Point(8, 64)
        Me.GroupBoxLabel.Name = "GroupBoxLabel"
        Me.GroupBoxLabel.Size = New System.Drawing.Size(288, 80)
        Me.GroupBoxLabel.TabIndex = 1
        Me.GroupBoxLabel.TabStop = False
        Me.GroupBoxLabel.Text = "Type of Items"
        '
        'txt_ItemType
        '
        Me.txt_ItemType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ItemType.Location = New System.Drawing.Point(16, 32)
        Me.txt_ItemType.Name = "txt_ItemType"
        Me.txt_ItemType.Size = New System.Drawing.Size(264, 20)
        Me.txt_ItemType.TabIndex = 0
        Me.txt_ItemType.Text = "Business Units/Products"
        '
        'grp_Items
        '
        Me.grp_Items.Controls.Add(Me.txt_Items)
        Me.grp_Items.Controls.Add(Me.cmd_Add)
        Me.grp_Items.Controls.Add(Me.lbl_Item)
        Me.grp_Items.Controls.Add(Me.cmd_Delete)
        Me.grp_Items.Controls.Add(Me.cmd_Down)
        Me.grp_Items.Controls.Add(Me.cmd_Up)
        Me.grp_Items.Controls.Add(Me.lbl_ListItems)
        Me.grp_Items.Controls.Add(Me.lst_Items)
        Me.grp_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_Items.Location = New System.Drawing.Point(8, 152)
        Me.grp_Items.Name = "grp_Items"
        Me.grp_Items.Size = New System.Drawing.Size(288, 272)
        Me.grp_Items.TabIndex = 2
        Me.grp_Items.TabStop = False
        Me.grp_Items.Text = "Business Units/Products"
        '
        'txt_Items
        '
        Me.txt_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Items.Location = New System.Drawing.Point(16, 48)
        Me.txt_Items.Name = "txt_Items"
        Me.txt_Items.Size = New System.Drawing.Size(260, 20)
        Me.txt_Items.TabIndex = 1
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
        'lbl_Item
        '
        Me.lbl_Item.AutoSize = True
        Me.lbl_Item.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Item.Location = New System.Drawing.Point(16, 32)
        Me.lbl_Item.Name = "lbl_Item"
        Me.lbl_Item.Size = New System.Drawing.Size(177, 13)
        Me.lbl_Item.TabIndex = 0
        Me.lbl_Item.Text = "Enter new Business Units/Products:"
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
        'lbl_ListItems
        '
        Me.lbl_ListItems.AutoSize = True
        Me.lbl_ListItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ListItems.Location = New System.Drawing.Point(16, 104)
        Me.lbl_ListItems.Name = "lbl_ListItems"
        Me.lbl_ListItems.Size = New System.Drawing.Size(157, 13)
        Me.lbl_ListItems.TabIndex = 3
        Me.lbl_ListItems.Text = "List of Business Units/Products:"
        '
        'lst_Items
        '
        Me.lst_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_Items.Location = New System.Drawing.Point(16, 120)
        Me.lst_Items.Name = "lst_Items"
        Me.lst_Items.Size = New System.Drawing.Size(256, 108)
        Me.lst_Items.TabIndex = 4
        '
        'lbl_Explanation
        '
        Me.lbl_Explanation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Explanation.Location = New System.Drawing.Point(8, 8)
        Me.lbl_Explanation.Name = "lbl_Explanation"
        Me.lbl_Explanation.Size = New System.Drawing.Size(288, 40)
        Me.lbl_Explanation.TabIndex = 0
        Me.lbl_Explanation.Text = "Please label the type of items (e.g., business units or products), and list the di" & _
            "fferent items that will be rated and compared."
        '
        'usrGETemplateSelItems
        '
        Me.Controls.Add(Me.GroupBoxLabel)
        Me.Controls.Add(Me.grp_Items)
        Me.Controls.Add(Me.lbl_Explanation)
        Me.HelpProvider4Me.SetHelpKeyword(Me, "GE/Create_Template/Add_Business_Units.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "usrGETemplateSelItems"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(304, 432)
        Me.GroupBoxLabel.ResumeLayout(False)
        Me.GroupBoxLabel.PerformLayout()
        Me.grp_Items.ResumeLayout(False)
        Me.grp_Items.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
