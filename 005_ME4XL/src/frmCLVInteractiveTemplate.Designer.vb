<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCLVInteractiveTemplate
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

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents cmd_Previous As System.Windows.Forms.Button
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents cmd_Add As System.Windows.Forms.Button
    Friend WithEvents cmd_Delete As System.Windows.Forms.Button
    Friend WithEvents cmd_Down As System.Windows.Forms.Button
    Friend WithEvents cmd_Up As System.Windows.Forms.Button
    Friend WithEvents lst_Segments As System.Windows.Forms.ListBox
    Friend WithEvents txt_Segment As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCLVInteractiveTemplate))
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmd_Add = New System.Windows.Forms.Button
        Me.cmd_Delete = New System.Windows.Forms.Button
        Me.cmd_Down = New System.Windows.Forms.Button
        Me.cmd_Up = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lst_Segments = New System.Windows.Forms.ListBox
        Me.txt_Segment = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmd_Previous = New System.Windows.Forms.Button
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Enter the segments of your CLV analysis. A segment of ""lost customers"" will automa" & _
            "tically be added."
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(40, 376)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Cancel.TabIndex = 4
        Me.cmd_Cancel.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmd_Add)
        Me.GroupBox1.Controls.Add(Me.cmd_Delete)
        Me.GroupBox1.Controls.Add(Me.cmd_Down)
        Me.GroupBox1.Controls.Add(Me.cmd_Up)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lst_Segments)
        Me.GroupBox1.Controls.Add(Me.txt_Segment)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 296)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Segments"
        '
        'cmd_Add
        '
        Me.cmd_Add.Enabled = False
        Me.cmd_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Add.Location = New System.Drawing.Point(16, 80)
        Me.cmd_Add.Name = "cmd_Add"
        Me.cmd_Add.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Add.TabIndex = 2
        Me.cmd_Add.Text = "Add to list"
        '
        'cmd_Delete
        '
        Me.cmd_Delete.Enabled = False
        Me.cmd_Delete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Delete.Location = New System.Drawing.Point(192, 264)
        Me.cmd_Delete.Name = "cmd_Delete"
        Me.cmd_Delete.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Delete.TabIndex = 7
        Me.cmd_Delete.Text = "Delete"
        '
        'cmd_Down
        '
        Me.cmd_Down.Enabled = False
        Me.cmd_Down.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Down.Location = New System.Drawing.Point(104, 264)
        Me.cmd_Down.Name = "cmd_Down"
        Me.cmd_Down.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Down.TabIndex = 6
        Me.cmd_Down.Text = "Down"
        '
        'cmd_Up
        '
        Me.cmd_Up.Enabled = False
        Me.cmd_Up.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Up.Location = New System.Drawing.Point(16, 264)
        Me.cmd_Up.Name = "cmd_Up"
        Me.cmd_Up.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Up.TabIndex = 5
        Me.cmd_Up.Text = "Up"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "List of Segments"
        '
        'lst_Segments
        '
        Me.lst_Segments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_Segments.Location = New System.Drawing.Point(16, 136)
        Me.lst_Segments.Name = "lst_Segments"
        Me.lst_Segments.Size = New System.Drawing.Size(256, 121)
        Me.lst_Segments.TabIndex = 4
        '
        'txt_Segment
        '
        Me.txt_Segment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Segment.Location = New System.Drawing.Point(16, 56)
        Me.txt_Segment.Name = "txt_Segment"
        Me.txt_Segment.Size = New System.Drawing.Size(256, 20)
        Me.txt_Segment.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "New segment"
        '
        'cmd_Previous
        '
        Me.cmd_Previous.Enabled = False
        Me.cmd_Previous.Location = New System.Drawing.Point(128, 376)
        Me.cmd_Previous.Name = "cmd_Previous"
        Me.cmd_Previous.Size = New System.Drawing.Size(80, 24)
        Me.cmd_Previous.TabIndex = 3
        Me.cmd_Previous.Text = "< &Previous"
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_OK.Enabled = False
        Me.cmd_OK.Location = New System.Drawing.Point(216, 376)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(80, 24)
        Me.cmd_OK.TabIndex = 2
        Me.cmd_OK.Text = "&OK"
        '
        'HelpProvider4Me
        '
        Me.HelpProvider4Me.SetHelpKeyword(Me, "CLV\Create_Template\Adding_Segments.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        '
        'frmCLVInteractiveTemplate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(306, 412)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmd_Previous)
        Me.Controls.Add(Me.cmd_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCLVInteractiveTemplate"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Customer Lifetime Value Template"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
