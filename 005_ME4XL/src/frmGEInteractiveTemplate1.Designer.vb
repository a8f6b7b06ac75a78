Partial Public Class frmGEInteractiveTemplate1

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents LabelExplanation As System.Windows.Forms.Label
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonDown As System.Windows.Forms.Button
    Friend WithEvents ButtonUp As System.Windows.Forms.Button
    Friend WithEvents ButtonPrevious As System.Windows.Forms.Button
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBoxLabel As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxLabel As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxItems As System.Windows.Forms.GroupBox
    Friend WithEvents LabelItem As System.Windows.Forms.Label
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents ListBoxItems As System.Windows.Forms.ListBox
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents ComboBoxItems As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDownAdd As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAdd2 As System.Windows.Forms.Label
    Friend WithEvents LabelAdd1 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxAdd As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGEInteractiveTemplate1))
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelExplanation = New System.Windows.Forms.Label
        Me.GroupBoxItems = New System.Windows.Forms.GroupBox
        Me.ComboBoxItems = New System.Windows.Forms.ComboBox
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.LabelItem = New System.Windows.Forms.Label
        Me.ButtonDelete = New System.Windows.Forms.Button
        Me.ButtonDown = New System.Windows.Forms.Button
        Me.ButtonUp = New System.Windows.Forms.Button
        Me.LabelItems = New System.Windows.Forms.Label
        Me.ListBoxItems = New System.Windows.Forms.ListBox
        Me.ButtonPrevious = New System.Windows.Forms.Button
        Me.ButtonNext = New System.Windows.Forms.Button
        Me.GroupBoxLabel = New System.Windows.Forms.GroupBox
        Me.TextBoxLabel = New System.Windows.Forms.TextBox
        Me.NumericUpDownAdd = New System.Windows.Forms.NumericUpDown
        Me.LabelAdd2 = New System.Windows.Forms.Label
        Me.LabelAdd1 = New System.Windows.Forms.Label
        Me.GroupBoxAdd = New System.Windows.Forms.GroupBox
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBoxItems.SuspendLayout()
        Me.GroupBoxLabel.SuspendLayout()
        CType(Me.NumericUpDownAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxAdd.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(248, 360)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 24)
        Me.ButtonCancel.TabIndex = 16
        Me.ButtonCancel.Text = "Cancel"
        '
        'LabelExplanation
        '
        Me.LabelExplanation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExplanation.Location = New System.Drawing.Point(8, 8)
        Me.LabelExplanation.Name = "LabelExplanation"
        Me.LabelExplanation.Size = New System.Drawing.Size(496, 32)
        Me.LabelExplanation.TabIndex = 14
        Me.LabelExplanation.Text = "Please label the type of items (e.g., business units or products), and list the d" & _
            "ifferent items that will be rated and compared."
        '
        'GroupBoxItems
        '
        Me.GroupBoxItems.Controls.Add(Me.ComboBoxItems)
        Me.GroupBoxItems.Controls.Add(Me.ButtonAdd)
        Me.GroupBoxItems.Controls.Add(Me.LabelItem)
        Me.GroupBoxItems.Controls.Add(Me.ButtonDelete)
        Me.GroupBoxItems.Controls.Add(Me.ButtonDown)
        Me.GroupBoxItems.Controls.Add(Me.ButtonUp)
        Me.GroupBoxItems.Controls.Add(Me.LabelItems)
        Me.GroupBoxItems.Controls.Add(Me.ListBoxItems)
        Me.GroupBoxItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxItems.Location = New System.Drawing.Point(216, 64)
        Me.GroupBoxItems.Name = "GroupBoxItems"
        Me.GroupBoxItems.Size = New System.Drawing.Size(288, 272)
        Me.GroupBoxItems.TabIndex = 21
        Me.GroupBoxItems.TabStop = False
        Me.GroupBoxItems.Text = "Business Units/Products"
        '
        'ComboBoxItems
        '
        Me.ComboBoxItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxItems.Location = New System.Drawing.Point(16, 48)
        Me.ComboBoxItems.Name = "ComboBoxItems"
        Me.ComboBoxItems.Size = New System.Drawing.Size(256, 21)
        Me.ComboBoxItems.TabIndex = 24
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAdd.Location = New System.Drawing.Point(16, 72)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(80, 24)
        Me.ButtonAdd.TabIndex = 22
        Me.ButtonAdd.Text = "Add"
        '
        'LabelItem
        '
        Me.LabelItem.AutoSize = True
        Me.LabelItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem.Location = New System.Drawing.Point(16, 32)
        Me.LabelItem.Name = "LabelItem"
        Me.LabelItem.Size = New System.Drawing.Size(174, 13)
        Me.LabelItem.TabIndex = 20
        Me.LabelItem.Text = "Enter new Business Units/Products"
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Enabled = False
        Me.ButtonDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDelete.Location = New System.Drawing.Point(192, 240)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(80, 24)
        Me.ButtonDelete.TabIndex = 18
        Me.ButtonDelete.Text = "Delete"
        '
        'ButtonDown
        '
        Me.ButtonDown.Enabled = False
        Me.ButtonDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDown.Location = New System.Drawing.Point(104, 240)
        Me.ButtonDown.Name = "ButtonDown"
        Me.ButtonDown.Size = New System.Drawing.Size(80, 24)
        Me.ButtonDown.TabIndex = 17
        Me.ButtonDown.Text = "Down"
        '
        'ButtonUp
        '
        Me.ButtonUp.Enabled = False
        Me.ButtonUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonUp.Location = New System.Drawing.Point(16, 240)
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.Size = New System.Drawing.Size(80, 24)
        Me.ButtonUp.TabIndex = 16
        Me.ButtonUp.Text = "Up"
        '
        'LabelItems
        '
        Me.LabelItems.AutoSize = True
        Me.LabelItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItems.Location = New System.Drawing.Point(16, 104)
        Me.LabelItems.Name = "LabelItems"
        Me.LabelItems.Size = New System.Drawing.Size(154, 13)
        Me.LabelItems.TabIndex = 12
        Me.LabelItems.Text = "List of Business Units/Products"
        '
        'ListBoxItems
        '
        Me.ListBoxItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxItems.Location = New System.Drawing.Point(16, 120)
        Me.ListBoxItems.Name = "ListBoxItems"
        Me.ListBoxItems.Size = New System.Drawing.Size(256, 108)
        Me.ListBoxItems.TabIndex = 11
        '
        'ButtonPrevious
        '
        Me.ButtonPrevious.DialogResult = System.Windows.Forms.DialogResult.No
        Me.ButtonPrevious.Location = New System.Drawing.Point(336, 360)
        Me.ButtonPrevious.Name = "ButtonPrevious"
        Me.ButtonPrevious.Size = New System.Drawing.Size(80, 24)
        Me.ButtonPrevious.TabIndex = 23
        Me.ButtonPrevious.Text = "< &Previous"
        '
        'ButtonNext
        '
        Me.ButtonNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonNext.Location = New System.Drawing.Point(424, 360)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(80, 24)
        Me.ButtonNext.TabIndex = 1
        Me.ButtonNext.Text = "&Next >"
        '
        'GroupBoxLabel
        '
        Me.GroupBoxLabel.Controls.Add(Me.TextBoxLabel)
        Me.GroupBoxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxLabel.Location = New System.Drawing.Point(8, 64)
        Me.GroupBoxLabel.Name = "GroupBoxLabel"
        Me.GroupBoxLabel.Size = New System.Drawing.Size(199, 64)
        Me.GroupBoxLabel.TabIndex = 35
        Me.GroupBoxLabel.TabStop = False
        Me.GroupBoxLabel.Text = "Type of Items"
        '
        'TextBoxLabel
        '
        Me.TextBoxLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxLabel.Location = New System.Drawing.Point(16, 32)
        Me.TextBoxLabel.Name = "TextBoxLabel"
        Me.TextBoxLabel.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxLabel.TabIndex = 28
        Me.TextBoxLabel.Text = "Business Units/Products"
        '
        'NumericUpDownAdd
        '
        Me.NumericUpDownAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownAdd.Location = New System.Drawing.Point(136, 32)
        Me.NumericUpDownAdd.Name = "NumericUpDownAdd"
        Me.NumericUpDownAdd.Size = New System.Drawing.Size(48, 20)
        Me.NumericUpDownAdd.TabIndex = 15
        Me.NumericUpDownAdd.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'LabelAdd2
        '
        Me.LabelAdd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAdd2.ForeColor = System.Drawing.SystemColors.Desktop
        Me.LabelAdd2.Location = New System.Drawing.Point(16, 80)
        Me.LabelAdd2.Name = "LabelAdd2"
        Me.LabelAdd2.Size = New System.Drawing.Size(176, 104)
        Me.LabelAdd2.TabIndex = 29
        Me.LabelAdd2.Text = "(Marketing Engineering will set up a template for a specific number of items. To " & _
            "easily add items later, think about leaving empty space. You can also insert col" & _
            "umns manually in Excel.)"
        '
        'LabelAdd1
        '
        Me.LabelAdd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAdd1.Location = New System.Drawing.Point(16, 34)
        Me.LabelAdd1.Name = "LabelAdd1"
        Me.LabelAdd1.Size = New System.Drawing.Size(113, 46)
        Me.LabelAdd1.TabIndex = 13
        Me.LabelAdd1.Text = "Leave space for up to additional items"
        '
        'GroupBoxAdd
        '
        Me.GroupBoxAdd.Controls.Add(Me.NumericUpDownAdd)
        Me.GroupBoxAdd.Controls.Add(Me.LabelAdd2)
        Me.GroupBoxAdd.Controls.Add(Me.LabelAdd1)
        Me.GroupBoxAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxAdd.Location = New System.Drawing.Point(8, 136)
        Me.GroupBoxAdd.Name = "GroupBoxAdd"
        Me.GroupBoxAdd.Size = New System.Drawing.Size(199, 200)
        Me.GroupBoxAdd.TabIndex = 36
        Me.GroupBoxAdd.TabStop = False
        Me.GroupBoxAdd.Text = "Additional Items"
        '
        'frmGEInteractiveTemplate1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(514, 396)
        Me.Controls.Add(Me.GroupBoxLabel)
        Me.Controls.Add(Me.ButtonPrevious)
        Me.Controls.Add(Me.ButtonNext)
        Me.Controls.Add(Me.GroupBoxItems)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.LabelExplanation)
        Me.Controls.Add(Me.GroupBoxAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGEInteractiveTemplate1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create GE Template"
        Me.GroupBoxItems.ResumeLayout(False)
        Me.GroupBoxItems.PerformLayout()
        Me.GroupBoxLabel.ResumeLayout(False)
        Me.GroupBoxLabel.PerformLayout()
        CType(Me.NumericUpDownAdd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxAdd.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
