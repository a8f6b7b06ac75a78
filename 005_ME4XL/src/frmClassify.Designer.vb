<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClassify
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbRespondents As System.Windows.Forms.CheckBox
    Friend WithEvents cbSaveChoices As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbRespondents = New System.Windows.Forms.CheckBox
        Me.cbSaveChoices = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 44)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Next, you will be asked to select the Classification Weights, the Classification Coefficients and the Discriminant Data to classify."
        '
        'cbRespondents
        '
        Me.cbRespondents.Checked = True
        Me.cbRespondents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRespondents.Location = New System.Drawing.Point(15, 60)
        Me.cbRespondents.Name = "cbRespondents"
        Me.cbRespondents.Size = New System.Drawing.Size(297, 24)
        Me.cbRespondents.TabIndex = 1
        Me.cbRespondents.Text = "First column contains respondents' ids"
        '
        'cbSaveChoices
        '
        Me.cbSaveChoices.Location = New System.Drawing.Point(15, 90)
        Me.cbSaveChoices.Name = "cbSaveChoices"
        Me.cbSaveChoices.Size = New System.Drawing.Size(297, 24)
        Me.cbSaveChoices.TabIndex = 2
        Me.cbSaveChoices.Text = "Save choices in current spreadsheet"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(144, 128)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&Next >"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(232, 128)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'frmClassify
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(324, 164)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbRespondents)
        Me.Controls.Add(Me.cbSaveChoices)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Cluster\Running_Classification.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClassify"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Run Classification"
        Me.ResumeLayout(False)

    End Sub

End Class
