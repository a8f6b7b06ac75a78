<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class usrRASegment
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

    Friend WithEvents lblSegmentName As System.Windows.Forms.Label
    Friend WithEvents numGrossMarginPerOutcome As System.Windows.Forms.NumericUpDown
    Friend WithEvents numCostPerEffort As System.Windows.Forms.NumericUpDown
    Friend WithEvents numCurrentOutcome As System.Windows.Forms.NumericUpDown
    Friend WithEvents HelpProvider4Me As HelpProvider
    Friend WithEvents numCurrentEffort As System.Windows.Forms.NumericUpDown


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.lblSegmentName = New System.Windows.Forms.Label()
        Me.numGrossMarginPerOutcome = New System.Windows.Forms.NumericUpDown()
        Me.numCostPerEffort = New System.Windows.Forms.NumericUpDown()
        Me.numCurrentOutcome = New System.Windows.Forms.NumericUpDown()
        Me.numCurrentEffort = New System.Windows.Forms.NumericUpDown()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        CType(Me.numGrossMarginPerOutcome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCostPerEffort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCurrentOutcome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCurrentEffort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSegmentName
        '
        Me.lblSegmentName.AutoSize = True
        Me.lblSegmentName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegmentName.Location = New System.Drawing.Point(7, 7)
        Me.lblSegmentName.Name = "lblSegmentName"
        Me.lblSegmentName.Size = New System.Drawing.Size(78, 13)
        Me.lblSegmentName.TabIndex = 0
        Me.lblSegmentName.Text = "Segment name"
        Me.lblSegmentName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numGrossMarginPerOutcome
        '
        Me.numGrossMarginPerOutcome.DecimalPlaces = 1
        Me.numGrossMarginPerOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numGrossMarginPerOutcome.Location = New System.Drawing.Point(439, 7)
        Me.numGrossMarginPerOutcome.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numGrossMarginPerOutcome.Name = "numGrossMarginPerOutcome"
        Me.numGrossMarginPerOutcome.Size = New System.Drawing.Size(96, 20)
        Me.numGrossMarginPerOutcome.TabIndex = 4
        '
        'numCostPerEffort
        '
        Me.numCostPerEffort.DecimalPlaces = 1
        Me.numCostPerEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCostPerEffort.Location = New System.Drawing.Point(335, 7)
        Me.numCostPerEffort.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numCostPerEffort.Name = "numCostPerEffort"
        Me.numCostPerEffort.Size = New System.Drawing.Size(96, 20)
        Me.numCostPerEffort.TabIndex = 3
        '
        'numCurrentOutcome
        '
        Me.numCurrentOutcome.DecimalPlaces = 1
        Me.numCurrentOutcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCurrentOutcome.Location = New System.Drawing.Point(231, 7)
        Me.numCurrentOutcome.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numCurrentOutcome.Name = "numCurrentOutcome"
        Me.numCurrentOutcome.Size = New System.Drawing.Size(96, 20)
        Me.numCurrentOutcome.TabIndex = 2
        '
        'numCurrentEffort
        '
        Me.numCurrentEffort.DecimalPlaces = 1
        Me.numCurrentEffort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numCurrentEffort.Location = New System.Drawing.Point(127, 7)
        Me.numCurrentEffort.Maximum = New Decimal(New Integer() {-727379969, 232, 0, 0})
        Me.numCurrentEffort.Name = "numCurrentEffort"
        Me.numCurrentEffort.Size = New System.Drawing.Size(96, 20)
        Me.numCurrentEffort.TabIndex = 1
        '
        'usrRASegment
        '
        Me.Controls.Add(Me.lblSegmentName)
        Me.Controls.Add(Me.numGrossMarginPerOutcome)
        Me.Controls.Add(Me.numCostPerEffort)
        Me.Controls.Add(Me.numCurrentOutcome)
        Me.Controls.Add(Me.numCurrentEffort)
        Me.Name = "usrRASegment"
        Me.Size = New System.Drawing.Size(536, 32)
        CType(Me.numGrossMarginPerOutcome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCostPerEffort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCurrentOutcome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCurrentEffort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
