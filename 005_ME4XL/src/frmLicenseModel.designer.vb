<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseModel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenseModel))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbClust = New System.Windows.Forms.RadioButton
        Me.rbReAlloc = New System.Windows.Forms.RadioButton
        Me.rbPositioning = New System.Windows.Forms.RadioButton
        Me.rbGE = New System.Windows.Forms.RadioButton
        Me.rbCLV = New System.Windows.Forms.RadioButton
        Me.rbMNL = New System.Windows.Forms.RadioButton
        Me.rbConjoint = New System.Windows.Forms.RadioButton
        Me.rbBass = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(216, 376)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(128, 376)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Later"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(288, 53)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Please select the model you wish to enable with your single-model purchase.  This" & _
            " selection is premanent unless the software is upgraded to the full version."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbClust)
        Me.GroupBox1.Controls.Add(Me.rbReAlloc)
        Me.GroupBox1.Controls.Add(Me.rbPositioning)
        Me.GroupBox1.Controls.Add(Me.rbGE)
        Me.GroupBox1.Controls.Add(Me.rbCLV)
        Me.GroupBox1.Controls.Add(Me.rbMNL)
        Me.GroupBox1.Controls.Add(Me.rbConjoint)
        Me.GroupBox1.Controls.Add(Me.rbBass)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 74)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 239)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Models"
        '
        'rbClust
        '
        Me.rbClust.AutoSize = True
        Me.rbClust.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbClust.Location = New System.Drawing.Point(6, 208)
        Me.rbClust.Name = "rbClust"
        Me.rbClust.Size = New System.Drawing.Size(140, 17)
        Me.rbClust.TabIndex = 7
        Me.rbClust.TabStop = True
        Me.rbClust.Text = "Segmentation/Targeting"
        Me.rbClust.UseVisualStyleBackColor = True
        '
        'rbReAlloc
        '
        Me.rbReAlloc.AutoSize = True
        Me.rbReAlloc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbReAlloc.Location = New System.Drawing.Point(6, 181)
        Me.rbReAlloc.Name = "rbReAlloc"
        Me.rbReAlloc.Size = New System.Drawing.Size(120, 17)
        Me.rbReAlloc.TabIndex = 6
        Me.rbReAlloc.TabStop = True
        Me.rbReAlloc.Text = "Resource Allocation"
        Me.rbReAlloc.UseVisualStyleBackColor = True
        '
        'rbPositioning
        '
        Me.rbPositioning.AutoSize = True
        Me.rbPositioning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPositioning.Location = New System.Drawing.Point(6, 154)
        Me.rbPositioning.Name = "rbPositioning"
        Me.rbPositioning.Size = New System.Drawing.Size(76, 17)
        Me.rbPositioning.TabIndex = 5
        Me.rbPositioning.TabStop = True
        Me.rbPositioning.Text = "Positioning"
        Me.rbPositioning.UseVisualStyleBackColor = True
        '
        'rbGE
        '
        Me.rbGE.AutoSize = True
        Me.rbGE.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbGE.Location = New System.Drawing.Point(6, 127)
        Me.rbGE.Name = "rbGE"
        Me.rbGE.Size = New System.Drawing.Size(163, 17)
        Me.rbGE.TabIndex = 4
        Me.rbGE.TabStop = True
        Me.rbGE.Text = "GE/McKinsey Portfolio Matrix"
        Me.rbGE.UseVisualStyleBackColor = True
        '
        'rbCLV
        '
        Me.rbCLV.AutoSize = True
        Me.rbCLV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCLV.Location = New System.Drawing.Point(6, 100)
        Me.rbCLV.Name = "rbCLV"
        Me.rbCLV.Size = New System.Drawing.Size(138, 17)
        Me.rbCLV.TabIndex = 3
        Me.rbCLV.TabStop = True
        Me.rbCLV.Text = "Customer Lifetime Value"
        Me.rbCLV.UseVisualStyleBackColor = True
        '
        'rbMNL
        '
        Me.rbMNL.AutoSize = True
        Me.rbMNL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMNL.Location = New System.Drawing.Point(6, 73)
        Me.rbMNL.Name = "rbMNL"
        Me.rbMNL.Size = New System.Drawing.Size(131, 17)
        Me.rbMNL.TabIndex = 2
        Me.rbMNL.TabStop = True
        Me.rbMNL.Text = "Customer Value (Logit)"
        Me.rbMNL.UseVisualStyleBackColor = True
        '
        'rbConjoint
        '
        Me.rbConjoint.AutoSize = True
        Me.rbConjoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbConjoint.Location = New System.Drawing.Point(6, 46)
        Me.rbConjoint.Name = "rbConjoint"
        Me.rbConjoint.Size = New System.Drawing.Size(63, 17)
        Me.rbConjoint.TabIndex = 1
        Me.rbConjoint.TabStop = True
        Me.rbConjoint.Text = "Conjoint"
        Me.rbConjoint.UseVisualStyleBackColor = True
        '
        'rbBass
        '
        Me.rbBass.AutoSize = True
        Me.rbBass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbBass.Location = New System.Drawing.Point(6, 19)
        Me.rbBass.Name = "rbBass"
        Me.rbBass.Size = New System.Drawing.Size(138, 17)
        Me.rbBass.TabIndex = 0
        Me.rbBass.TabStop = True
        Me.rbBass.Text = "Bass Forecasting Model"
        Me.rbBass.UseVisualStyleBackColor = True
        '
        'frmLicenseModel
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(306, 402)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseModel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a Model"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbBass As System.Windows.Forms.RadioButton
    Friend WithEvents rbClust As System.Windows.Forms.RadioButton
    Friend WithEvents rbReAlloc As System.Windows.Forms.RadioButton
    Friend WithEvents rbPositioning As System.Windows.Forms.RadioButton
    Friend WithEvents rbGE As System.Windows.Forms.RadioButton
    Friend WithEvents rbCLV As System.Windows.Forms.RadioButton
    Friend WithEvents rbMNL As System.Windows.Forms.RadioButton
    Friend WithEvents rbConjoint As System.Windows.Forms.RadioButton
End Class
