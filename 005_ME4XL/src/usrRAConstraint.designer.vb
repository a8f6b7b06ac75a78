<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRAConstraint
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
        Me.lblSegmentName = New System.Windows.Forms.Label()
        Me.numMaximum = New System.Windows.Forms.NumericUpDown()
        Me.numMinimum = New System.Windows.Forms.NumericUpDown()
        Me.cbMinimum = New System.Windows.Forms.CheckBox()
        Me.cbMaximum = New System.Windows.Forms.CheckBox()
        CType(Me.numMaximum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMinimum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSegmentName
        '
        Me.lblSegmentName.AutoSize = True
        Me.lblSegmentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegmentName.Location = New System.Drawing.Point(6, 7)
        Me.lblSegmentName.Name = "lblSegmentName"
        Me.lblSegmentName.Size = New System.Drawing.Size(78, 13)
        Me.lblSegmentName.TabIndex = 1
        Me.lblSegmentName.Text = "Segment name"
        Me.lblSegmentName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numMaximum
        '
        Me.numMaximum.DecimalPlaces = 3
        Me.numMaximum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numMaximum.Location = New System.Drawing.Point(287, 6)
        Me.numMaximum.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numMaximum.Name = "numMaximum"
        Me.numMaximum.Size = New System.Drawing.Size(80, 20)
        Me.numMaximum.TabIndex = 4
        '
        'numMinimum
        '
        Me.numMinimum.DecimalPlaces = 3
        Me.numMinimum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numMinimum.Location = New System.Drawing.Point(158, 6)
        Me.numMinimum.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numMinimum.Name = "numMinimum"
        Me.numMinimum.Size = New System.Drawing.Size(80, 20)
        Me.numMinimum.TabIndex = 3
        '
        'cbMinimum
        '
        Me.cbMinimum.AutoSize = True
        Me.cbMinimum.Checked = True
        Me.cbMinimum.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbMinimum.Location = New System.Drawing.Point(135, 9)
        Me.cbMinimum.Name = "cbMinimum"
        Me.cbMinimum.Size = New System.Drawing.Size(15, 14)
        Me.cbMinimum.TabIndex = 5
        Me.cbMinimum.UseVisualStyleBackColor = True
        '
        'cbMaximum
        '
        Me.cbMaximum.AutoSize = True
        Me.cbMaximum.Location = New System.Drawing.Point(265, 9)
        Me.cbMaximum.Name = "cbMaximum"
        Me.cbMaximum.Size = New System.Drawing.Size(15, 14)
        Me.cbMaximum.TabIndex = 6
        Me.cbMaximum.UseVisualStyleBackColor = True
        '
        'usrRAConstraint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.cbMaximum)
        Me.Controls.Add(Me.cbMinimum)
        Me.Controls.Add(Me.numMaximum)
        Me.Controls.Add(Me.numMinimum)
        Me.Controls.Add(Me.lblSegmentName)
        Me.Name = "usrRAConstraint"
        Me.Size = New System.Drawing.Size(443, 32)
        CType(Me.numMaximum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMinimum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSegmentName As System.Windows.Forms.Label
    Friend WithEvents numMaximum As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMinimum As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbMinimum As System.Windows.Forms.CheckBox
    Friend WithEvents cbMaximum As System.Windows.Forms.CheckBox

End Class
