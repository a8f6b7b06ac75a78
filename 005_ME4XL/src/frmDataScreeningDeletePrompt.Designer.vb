<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataScreeningDeletePrompt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYesToAll As System.Windows.Forms.Button
    Friend WithEvents btnNoToAll As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataScreeningDeletePrompt))
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnNoToAll = New System.Windows.Forms.Button
        Me.btnYesToAll = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'btnYes
        '
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnYes.Location = New System.Drawing.Point(8, 72)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(72, 24)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "Yes"
        '
        'btnNo
        '
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNo.Location = New System.Drawing.Point(104, 72)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(72, 24)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "No"
        '
        'btnNoToAll
        '
        Me.btnNoToAll.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNoToAll.Location = New System.Drawing.Point(296, 72)
        Me.btnNoToAll.Name = "btnNoToAll"
        Me.btnNoToAll.Size = New System.Drawing.Size(72, 24)
        Me.btnNoToAll.TabIndex = 2
        Me.btnNoToAll.Text = "No To All"
        '
        'btnYesToAll
        '
        Me.btnYesToAll.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnYesToAll.Location = New System.Drawing.Point(200, 72)
        Me.btnYesToAll.Name = "btnYesToAll"
        Me.btnYesToAll.Size = New System.Drawing.Size(72, 24)
        Me.btnYesToAll.TabIndex = 4
        Me.btnYesToAll.Text = "Yes To All"
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(8, 16)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(360, 48)
        Me.lblMessage.TabIndex = 5
        '
        'frmDataScreeningDeletePrompt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(376, 102)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnYesToAll)
        Me.Controls.Add(Me.btnNoToAll)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Appendix-MVDS\Deleting_Variance.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataScreeningDeletePrompt"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Screening"
        Me.ResumeLayout(False)

    End Sub

End Class
