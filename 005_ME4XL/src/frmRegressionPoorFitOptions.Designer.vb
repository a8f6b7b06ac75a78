<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegressionPoorFitOptions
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

    Friend WithEvents lblPoorFit As System.Windows.Forms.Label
    Friend WithEvents rbContinue As System.Windows.Forms.RadioButton
    Friend WithEvents rbAbortNoOutput As System.Windows.Forms.RadioButton
    Friend WithEvents rbAbortOutputSoFar As System.Windows.Forms.RadioButton
    Friend WithEvents rbRetry As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPoorFit = New System.Windows.Forms.Label
        Me.rbContinue = New System.Windows.Forms.RadioButton
        Me.rbAbortNoOutput = New System.Windows.Forms.RadioButton
        Me.rbAbortOutputSoFar = New System.Windows.Forms.RadioButton
        Me.rbRetry = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblPoorFit
        '
        Me.lblPoorFit.Location = New System.Drawing.Point(12, 9)
        Me.lblPoorFit.Name = "lblPoorFit"
        Me.lblPoorFit.Size = New System.Drawing.Size(300, 48)
        Me.lblPoorFit.TabIndex = 0
        Me.lblPoorFit.Text = "The current regression has a poor fit."
        '
        'rbContinue
        '
        Me.rbContinue.Checked = True
        Me.rbContinue.Location = New System.Drawing.Point(15, 62)
        Me.rbContinue.Name = "rbContinue"
        Me.rbContinue.Size = New System.Drawing.Size(297, 22)
        Me.rbContinue.TabIndex = 1
        Me.rbContinue.TabStop = True
        Me.rbContinue.Text = "Continue with the imputed values"
        '
        'rbAbortNoOutput
        '
        Me.rbAbortNoOutput.Location = New System.Drawing.Point(15, 86)
        Me.rbAbortNoOutput.Name = "rbAbortNoOutput"
        Me.rbAbortNoOutput.Size = New System.Drawing.Size(297, 22)
        Me.rbAbortNoOutput.TabIndex = 2
        Me.rbAbortNoOutput.Text = "Abort with no output"
        '
        'rbAbortOutputSoFar
        '
        Me.rbAbortOutputSoFar.Location = New System.Drawing.Point(15, 110)
        Me.rbAbortOutputSoFar.Name = "rbAbortOutputSoFar"
        Me.rbAbortOutputSoFar.Size = New System.Drawing.Size(297, 22)
        Me.rbAbortOutputSoFar.TabIndex = 3
        Me.rbAbortOutputSoFar.Text = "Abort and keep the values imputed so far"
        '
        'rbRetry
        '
        Me.rbRetry.Location = New System.Drawing.Point(15, 134)
        Me.rbRetry.Name = "rbRetry"
        Me.rbRetry.Size = New System.Drawing.Size(297, 22)
        Me.rbRetry.TabIndex = 4
        Me.rbRetry.Text = "Retry with another task"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(232, 166)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'frmRegressionPoorFitOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(324, 202)
        Me.Controls.Add(Me.lblPoorFit)
        Me.Controls.Add(Me.rbContinue)
        Me.Controls.Add(Me.rbAbortNoOutput)
        Me.Controls.Add(Me.rbAbortOutputSoFar)
        Me.Controls.Add(Me.rbRetry)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegressionPoorFitOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Poor Fit"
        Me.ResumeLayout(False)

    End Sub

End Class
