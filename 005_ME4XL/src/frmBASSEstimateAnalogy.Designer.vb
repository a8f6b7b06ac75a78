<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBASSEstimateAnalogy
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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBASSEstimateAnalogy))
        Me.gboxBenchmarkDatabase = New System.Windows.Forms.GroupBox()
        Me.lblProducts = New System.Windows.Forms.Label()
        Me.lblProductCategory = New System.Windows.Forms.Label()
        Me.cmbProductCategory = New System.Windows.Forms.ComboBox()
        Me.lstProducts = New System.Windows.Forms.ListBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.gboxPreview = New System.Windows.Forms.GroupBox()
        Me.pboxGraphPreview = New System.Windows.Forms.PictureBox()
        Me.lblPQValue = New System.Windows.Forms.Label()
        Me.gBoxNextStep = New System.Windows.Forms.GroupBox()
        Me.lblNextStep = New System.Windows.Forms.Label()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.gboxBenchmarkDatabase.SuspendLayout()
        Me.gboxPreview.SuspendLayout()
        CType(Me.pboxGraphPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gBoxNextStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'gboxBenchmarkDatabase
        '
        Me.gboxBenchmarkDatabase.Controls.Add(Me.lblProducts)
        Me.gboxBenchmarkDatabase.Controls.Add(Me.lblProductCategory)
        Me.gboxBenchmarkDatabase.Controls.Add(Me.cmbProductCategory)
        Me.gboxBenchmarkDatabase.Controls.Add(Me.lstProducts)
        Me.gboxBenchmarkDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gboxBenchmarkDatabase.Location = New System.Drawing.Point(8, 64)
        Me.gboxBenchmarkDatabase.Name = "gboxBenchmarkDatabase"
        Me.gboxBenchmarkDatabase.Size = New System.Drawing.Size(288, 288)
        Me.gboxBenchmarkDatabase.TabIndex = 42
        Me.gboxBenchmarkDatabase.TabStop = False
        Me.gboxBenchmarkDatabase.Text = "Benchmark Database"
        '
        'lblProducts
        '
        Me.lblProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProducts.Location = New System.Drawing.Point(16, 80)
        Me.lblProducts.Name = "lblProducts"
        Me.lblProducts.Size = New System.Drawing.Size(100, 16)
        Me.lblProducts.TabIndex = 3
        Me.lblProducts.Text = "Products:"
        '
        'lblProductCategory
        '
        Me.lblProductCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductCategory.Location = New System.Drawing.Point(16, 32)
        Me.lblProductCategory.Name = "lblProductCategory"
        Me.lblProductCategory.Size = New System.Drawing.Size(100, 16)
        Me.lblProductCategory.TabIndex = 2
        Me.lblProductCategory.Text = "Product Category"
        '
        'cmbProductCategory
        '
        Me.cmbProductCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProductCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProductCategory.Location = New System.Drawing.Point(16, 48)
        Me.cmbProductCategory.Name = "cmbProductCategory"
        Me.cmbProductCategory.Size = New System.Drawing.Size(256, 21)
        Me.cmbProductCategory.TabIndex = 0
        '
        'lstProducts
        '
        Me.lstProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProducts.Location = New System.Drawing.Point(16, 96)
        Me.lstProducts.Name = "lstProducts"
        Me.lstProducts.Size = New System.Drawing.Size(256, 173)
        Me.lstProducts.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(512, 376)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(424, 376)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'lblHeading
        '
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(8, 8)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(584, 32)
        Me.lblHeading.TabIndex = 40
        Me.lblHeading.Text = "Please select the product (set of parameters) you would like to use as a benchmark for your Bass analysis."
        '
        'gboxPreview
        '
        Me.gboxPreview.Controls.Add(Me.pboxGraphPreview)
        Me.gboxPreview.Controls.Add(Me.lblPQValue)
        Me.gboxPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gboxPreview.Location = New System.Drawing.Point(304, 64)
        Me.gboxPreview.Name = "gboxPreview"
        Me.gboxPreview.Size = New System.Drawing.Size(288, 200)
        Me.gboxPreview.TabIndex = 45
        Me.gboxPreview.TabStop = False
        Me.gboxPreview.Text = "Preview"
        '
        'pboxGraphPreview
        '
        Me.pboxGraphPreview.BackColor = System.Drawing.Color.White
        Me.pboxGraphPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pboxGraphPreview.Location = New System.Drawing.Point(16, 24)
        Me.pboxGraphPreview.Name = "pboxGraphPreview"
        Me.pboxGraphPreview.Size = New System.Drawing.Size(256, 144)
        Me.pboxGraphPreview.TabIndex = 0
        Me.pboxGraphPreview.TabStop = False
        '
        'lblPQValue
        '
        Me.lblPQValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPQValue.Location = New System.Drawing.Point(16, 168)
        Me.lblPQValue.Name = "lblPQValue"
        Me.lblPQValue.Size = New System.Drawing.Size(256, 23)
        Me.lblPQValue.TabIndex = 1
        Me.lblPQValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gBoxNextStep
        '
        Me.gBoxNextStep.Controls.Add(Me.lblNextStep)
        Me.gBoxNextStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gBoxNextStep.Location = New System.Drawing.Point(304, 272)
        Me.gBoxNextStep.Name = "gBoxNextStep"
        Me.gBoxNextStep.Size = New System.Drawing.Size(288, 80)
        Me.gBoxNextStep.TabIndex = 52
        Me.gBoxNextStep.TabStop = False
        Me.gBoxNextStep.Text = "Next Steps"
        '
        'lblNextStep
        '
        Me.lblNextStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNextStep.Location = New System.Drawing.Point(16, 32)
        Me.lblNextStep.Name = "lblNextStep"
        Me.lblNextStep.Size = New System.Drawing.Size(264, 32)
        Me.lblNextStep.TabIndex = 28
        Me.lblNextStep.Text = "Next, you will be asked to select Cell Ranges for copying the selected p/q solution."
        '
        'frmBASSEstimateAnalogy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(602, 412)
        Me.Controls.Add(Me.gBoxNextStep)
        Me.Controls.Add(Me.gboxPreview)
        Me.Controls.Add(Me.gboxBenchmarkDatabase)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblHeading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Bass\Estimating_Parameters_Using_Analogy.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBASSEstimateAnalogy"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bass"
        Me.gboxBenchmarkDatabase.ResumeLayout(False)
        Me.gboxPreview.ResumeLayout(False)
        CType(Me.pboxGraphPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gBoxNextStep.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pboxGraphPreview As System.Windows.Forms.PictureBox
    Friend WithEvents cmbProductCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lstProducts As System.Windows.Forms.ListBox
    Friend WithEvents lblPQValue As System.Windows.Forms.Label
    Friend WithEvents gboxBenchmarkDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents lblProducts As System.Windows.Forms.Label
    Friend WithEvents lblProductCategory As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents gboxPreview As System.Windows.Forms.GroupBox
    Friend WithEvents gBoxNextStep As System.Windows.Forms.GroupBox
    Friend WithEvents lblNextStep As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
End Class
