<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRAConstraints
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

    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents gbSegments As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbGlobalConstraint As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents scrPanel As System.Windows.Forms.Panel
    Friend WithEvents chkSaveChoice As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRAConstraints))
        Me.btnPrev = New System.Windows.Forms.Button
        Me.gbSegments = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbGlobalConstraint = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkSaveChoice = New System.Windows.Forms.CheckBox
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.scrPanel = New System.Windows.Forms.Panel
        Me.gbSegments.SuspendLayout()
        Me.gbGlobalConstraint.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrev
        '
        Me.btnPrev.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.btnPrev.Location = New System.Drawing.Point(296, 448)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(80, 24)
        Me.btnPrev.TabIndex = 36
        Me.btnPrev.Text = "< &Previous"
        '
        'gbSegments
        '
        Me.gbSegments.Controls.Add(Me.scrPanel)
        Me.gbSegments.Controls.Add(Me.Label3)
        Me.gbSegments.Controls.Add(Me.Label2)
        Me.gbSegments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbSegments.Location = New System.Drawing.Point(8, 144)
        Me.gbSegments.Name = "gbSegments"
        Me.gbSegments.Size = New System.Drawing.Size(456, 288)
        Me.gbSegments.TabIndex = 33
        Me.gbSegments.TabStop = False
        Me.gbSegments.Text = "Constraints per Segment"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Location = New System.Drawing.Point(344, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 86
        Me.Label3.Text = "Maximum"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(192, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Minimum"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(456, 32)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Enter the constraints of your resource allocation analysis (minimum and maximum e" & _
            "ffort level, globally and per segment)."
        '
        'btnNext
        '
        Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnNext.Location = New System.Drawing.Point(384, 448)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 34
        Me.btnNext.Text = "&Next >"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(208, 448)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 35
        Me.btnCancel.Text = "Cancel"
        '
        'gbGlobalConstraint
        '
        Me.gbGlobalConstraint.Controls.Add(Me.Label1)
        Me.gbGlobalConstraint.Controls.Add(Me.Label5)
        Me.gbGlobalConstraint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbGlobalConstraint.Location = New System.Drawing.Point(8, 64)
        Me.gbGlobalConstraint.Name = "gbGlobalConstraint"
        Me.gbGlobalConstraint.Size = New System.Drawing.Size(456, 74)
        Me.gbGlobalConstraint.TabIndex = 37
        Me.gbGlobalConstraint.TabStop = False
        Me.gbGlobalConstraint.Text = "Global Constraint"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(344, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 86
        Me.Label1.Text = "Maximum"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label5.Location = New System.Drawing.Point(192, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 13)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "Minimum"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSaveChoice
        '
        Me.chkSaveChoice.Location = New System.Drawing.Point(8, 444)
        Me.chkSaveChoice.Name = "chkSaveChoice"
        Me.chkSaveChoice.Size = New System.Drawing.Size(192, 32)
        Me.chkSaveChoice.TabIndex = 53
        Me.chkSaveChoice.Text = "Save choices in current spreadsheet"
        '
        'HelpProvider4Me
        '
        '
        'scrPanel
        '
        Me.scrPanel.AutoScroll = True
        Me.scrPanel.Location = New System.Drawing.Point(6, 32)
        Me.scrPanel.Name = "scrPanel"
        Me.scrPanel.Size = New System.Drawing.Size(444, 250)
        Me.scrPanel.TabIndex = 87
        '
        'frmRAConstraints
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 484)
        Me.Controls.Add(Me.chkSaveChoice)
        Me.Controls.Add(Me.gbGlobalConstraint)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.gbSegments)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator\Adding_Constraints.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRAConstraints"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resource Allocation"
        Me.gbSegments.ResumeLayout(False)
        Me.gbSegments.PerformLayout()
        Me.gbGlobalConstraint.ResumeLayout(False)
        Me.gbGlobalConstraint.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
