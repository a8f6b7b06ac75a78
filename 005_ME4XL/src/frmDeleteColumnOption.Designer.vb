Option Strict On
Option Explicit On 

Partial Public Class frmDeleteColumnOption

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents rd_Column2 As System.Windows.Forms.RadioButton
    Friend WithEvents rd_Column1 As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDeleteColumnOption))
        Me.lblMsg = New System.Windows.Forms.Label
        Me.rd_Column2 = New System.Windows.Forms.RadioButton
        Me.rd_Column1 = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblMsg.Location = New System.Drawing.Point(8, 8)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(228, 40)
        Me.lblMsg.TabIndex = 14
        '
        'rd_Column2
        '
        Me.rd_Column2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_Column2.Location = New System.Drawing.Point(8, 80)
        Me.rd_Column2.Name = "rd_Column2"
        Me.rd_Column2.Size = New System.Drawing.Size(228, 20)
        Me.rd_Column2.TabIndex = 13
        Me.rd_Column2.Text = "Column2"
        '
        'rd_Column1
        '
        Me.rd_Column1.Checked = True
        Me.rd_Column1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_Column1.Location = New System.Drawing.Point(8, 52)
        Me.rd_Column1.Name = "rd_Column1"
        Me.rd_Column1.Size = New System.Drawing.Size(228, 20)
        Me.rd_Column1.TabIndex = 12
        Me.rd_Column1.TabStop = True
        Me.rd_Column1.Text = "Column1"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(56, 108)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(124, 23)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        '
        'frmDeleteColumnOption
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(242, 136)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.rd_Column2)
        Me.Controls.Add(Me.rd_Column1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeleteColumnOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Delete Column Option"
        Me.ResumeLayout(False)

    End Sub

End Class
