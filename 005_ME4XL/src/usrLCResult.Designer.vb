<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrLCResult
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkReport = New System.Windows.Forms.CheckBox
        Me.lblProb = New System.Windows.Forms.Label
        Me.lblSegs = New System.Windows.Forms.Label
        Me.lblDupes = New System.Windows.Forms.Label
        Me.lblCycles = New System.Windows.Forms.Label
        Me.lblParams = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkReport
        '
        Me.chkReport.AutoSize = True
        Me.chkReport.Location = New System.Drawing.Point(3, 3)
        Me.chkReport.Name = "chkReport"
        Me.chkReport.Size = New System.Drawing.Size(15, 14)
        Me.chkReport.TabIndex = 0
        Me.chkReport.UseVisualStyleBackColor = True
        '
        'lblProb
        '
        Me.lblProb.AutoSize = True
        Me.lblProb.Location = New System.Drawing.Point(24, 4)
        Me.lblProb.Name = "lblProb"
        Me.lblProb.Size = New System.Drawing.Size(40, 13)
        Me.lblProb.TabIndex = 1
        Me.lblProb.Text = "-12345"
        '
        'lblSegs
        '
        Me.lblSegs.AutoSize = True
        Me.lblSegs.Location = New System.Drawing.Point(144, 3)
        Me.lblSegs.Name = "lblSegs"
        Me.lblSegs.Size = New System.Drawing.Size(13, 13)
        Me.lblSegs.TabIndex = 2
        Me.lblSegs.Text = "4"
        '
        'lblDupes
        '
        Me.lblDupes.AutoSize = True
        Me.lblDupes.Location = New System.Drawing.Point(250, 4)
        Me.lblDupes.Name = "lblDupes"
        Me.lblDupes.Size = New System.Drawing.Size(19, 13)
        Me.lblDupes.TabIndex = 3
        Me.lblDupes.Text = "12"
        '
        'lblCycles
        '
        Me.lblCycles.AutoSize = True
        Me.lblCycles.Location = New System.Drawing.Point(290, 3)
        Me.lblCycles.Name = "lblCycles"
        Me.lblCycles.Size = New System.Drawing.Size(19, 13)
        Me.lblCycles.TabIndex = 4
        Me.lblCycles.Text = "36"
        '
        'lblParams
        '
        Me.lblParams.AutoSize = True
        Me.lblParams.Location = New System.Drawing.Point(196, 4)
        Me.lblParams.Name = "lblParams"
        Me.lblParams.Size = New System.Drawing.Size(19, 13)
        Me.lblParams.TabIndex = 5
        Me.lblParams.Text = "70"
        '
        'usrLCResult
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblParams)
        Me.Controls.Add(Me.lblCycles)
        Me.Controls.Add(Me.lblDupes)
        Me.Controls.Add(Me.lblSegs)
        Me.Controls.Add(Me.lblProb)
        Me.Controls.Add(Me.chkReport)
        Me.Name = "usrLCResult"
        Me.Size = New System.Drawing.Size(318, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkReport As System.Windows.Forms.CheckBox
    Friend WithEvents lblProb As System.Windows.Forms.Label
    Friend WithEvents lblSegs As System.Windows.Forms.Label
    Friend WithEvents lblDupes As System.Windows.Forms.Label
    Friend WithEvents lblCycles As System.Windows.Forms.Label
    Friend WithEvents lblParams As System.Windows.Forms.Label

End Class
