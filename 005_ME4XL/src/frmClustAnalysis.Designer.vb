Partial Public Class frmClustAnalysis
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents radioTypeKMeans As System.Windows.Forms.RadioButton
    Friend WithEvents radioTypeHierarchical As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents numClusters As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents radioFactor As System.Windows.Forms.RadioButton
    Friend WithEvents radioStandardize As System.Windows.Forms.RadioButton
    Friend WithEvents radioSegDummy As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents numSignificance As System.Windows.Forms.NumericUpDown
    Friend WithEvents checkDiscriminant As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents radioHighlightNone As System.Windows.Forms.RadioButton
    Friend WithEvents radioHighlightStats As System.Windows.Forms.RadioButton
    Friend WithEvents radioHighlightLoHi As System.Windows.Forms.RadioButton
    Friend WithEvents checkIDPresent As System.Windows.Forms.CheckBox
    Friend WithEvents checkSaveRanges As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProviderNumClust As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblNext As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClustAnalysis))
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.numClusters = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.radioTypeKMeans = New System.Windows.Forms.RadioButton
        Me.radioTypeHierarchical = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.radioHighlightNone = New System.Windows.Forms.RadioButton
        Me.radioHighlightStats = New System.Windows.Forms.RadioButton
        Me.radioHighlightLoHi = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.checkIDPresent = New System.Windows.Forms.CheckBox
        Me.radioFactor = New System.Windows.Forms.RadioButton
        Me.radioStandardize = New System.Windows.Forms.RadioButton
        Me.radioSegDummy = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.numSignificance = New System.Windows.Forms.NumericUpDown
        Me.checkDiscriminant = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblNext = New System.Windows.Forms.Label
        Me.checkSaveRanges = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ErrorProviderNumClust = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.numClusters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numSignificance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.ErrorProviderNumClust, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HelpProvider4Me
        '
        Me.HelpProvider4Me.HelpNamespace = "C:\Program Files\ValraRo, Inc\Dolphin\Dolphin.CHM"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numClusters)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.radioTypeKMeans)
        Me.GroupBox1.Controls.Add(Me.radioTypeHierarchical)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 120)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Analysis Options"
        '
        'numClusters
        '
        Me.numClusters.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numClusters.Location = New System.Drawing.Point(120, 32)
        Me.numClusters.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.numClusters.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numClusters.Name = "numClusters"
        Me.numClusters.Size = New System.Drawing.Size(48, 20)
        Me.numClusters.TabIndex = 43
        Me.numClusters.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Number of Clusters"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radioTypeKMeans
        '
        Me.radioTypeKMeans.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioTypeKMeans.Location = New System.Drawing.Point(16, 88)
        Me.radioTypeKMeans.Name = "radioTypeKMeans"
        Me.radioTypeKMeans.Size = New System.Drawing.Size(160, 24)
        Me.radioTypeKMeans.TabIndex = 1
        Me.radioTypeKMeans.Text = "K-Means"
        '
        'radioTypeHierarchical
        '
        Me.radioTypeHierarchical.Checked = True
        Me.radioTypeHierarchical.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioTypeHierarchical.Location = New System.Drawing.Point(16, 64)
        Me.radioTypeHierarchical.Name = "radioTypeHierarchical"
        Me.radioTypeHierarchical.Size = New System.Drawing.Size(160, 24)
        Me.radioTypeHierarchical.TabIndex = 0
        Me.radioTypeHierarchical.TabStop = True
        Me.radioTypeHierarchical.Text = "Hierarchical Clustering"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(432, 32)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Please select the options to run cluster analysis."
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radioHighlightNone)
        Me.GroupBox4.Controls.Add(Me.radioHighlightStats)
        Me.GroupBox4.Controls.Add(Me.radioHighlightLoHi)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(184, 104)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Display Options"
        '
        'radioHighlightNone
        '
        Me.radioHighlightNone.Checked = True
        Me.radioHighlightNone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioHighlightNone.Location = New System.Drawing.Point(16, 24)
        Me.radioHighlightNone.Name = "radioHighlightNone"
        Me.radioHighlightNone.Size = New System.Drawing.Size(160, 24)
        Me.radioHighlightNone.TabIndex = 2
        Me.radioHighlightNone.TabStop = True
        Me.radioHighlightNone.Text = "No highlights"
        '
        'radioHighlightStats
        '
        Me.radioHighlightStats.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioHighlightStats.Location = New System.Drawing.Point(16, 72)
        Me.radioHighlightStats.Name = "radioHighlightStats"
        Me.radioHighlightStats.Size = New System.Drawing.Size(160, 24)
        Me.radioHighlightStats.TabIndex = 1
        Me.radioHighlightStats.Text = "Statistical differences"
        '
        'radioHighlightLoHi
        '
        Me.radioHighlightLoHi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioHighlightLoHi.Location = New System.Drawing.Point(16, 48)
        Me.radioHighlightLoHi.Name = "radioHighlightLoHi"
        Me.radioHighlightLoHi.Size = New System.Drawing.Size(160, 24)
        Me.radioHighlightLoHi.TabIndex = 0
        Me.radioHighlightLoHi.Text = "Lowest vs. highest"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.checkIDPresent)
        Me.GroupBox3.Controls.Add(Me.radioFactor)
        Me.GroupBox3.Controls.Add(Me.radioStandardize)
        Me.GroupBox3.Controls.Add(Me.radioSegDummy)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(208, 48)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 136)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Segmentation Data"
        '
        'checkIDPresent
        '
        Me.checkIDPresent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.checkIDPresent.Location = New System.Drawing.Point(16, 104)
        Me.checkIDPresent.Name = "checkIDPresent"
        Me.checkIDPresent.Size = New System.Drawing.Size(216, 24)
        Me.checkIDPresent.TabIndex = 39
        Me.checkIDPresent.Text = "First column contains respondents' ids"
        '
        'radioFactor
        '
        Me.radioFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioFactor.Location = New System.Drawing.Point(16, 72)
        Me.radioFactor.Name = "radioFactor"
        Me.radioFactor.Size = New System.Drawing.Size(216, 24)
        Me.radioFactor.TabIndex = 14
        Me.radioFactor.Text = "Reduce data through Factor Analysis"
        '
        'radioStandardize
        '
        Me.radioStandardize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioStandardize.Location = New System.Drawing.Point(16, 48)
        Me.radioStandardize.Name = "radioStandardize"
        Me.radioStandardize.Size = New System.Drawing.Size(216, 24)
        Me.radioStandardize.TabIndex = 13
        Me.radioStandardize.Text = "Standardize data"
        '
        'radioSegDummy
        '
        Me.radioSegDummy.Checked = True
        Me.radioSegDummy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radioSegDummy.Location = New System.Drawing.Point(16, 24)
        Me.radioSegDummy.Name = "radioSegDummy"
        Me.radioSegDummy.Size = New System.Drawing.Size(216, 24)
        Me.radioSegDummy.TabIndex = 12
        Me.radioSegDummy.TabStop = True
        Me.radioSegDummy.Text = "No transformation (raw data)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.numSignificance)
        Me.GroupBox2.Controls.Add(Me.checkDiscriminant)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(208, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 88)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Discriminant Data"
        '
        'numSignificance
        '
        Me.numSignificance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numSignificance.Location = New System.Drawing.Point(176, 56)
        Me.numSignificance.Name = "numSignificance"
        Me.numSignificance.Size = New System.Drawing.Size(48, 20)
        Me.numSignificance.TabIndex = 43
        Me.numSignificance.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'checkDiscriminant
        '
        Me.checkDiscriminant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.checkDiscriminant.Location = New System.Drawing.Point(16, 24)
        Me.checkDiscriminant.Name = "checkDiscriminant"
        Me.checkDiscriminant.Size = New System.Drawing.Size(216, 24)
        Me.checkDiscriminant.TabIndex = 40
        Me.checkDiscriminant.Text = "Enable discriminant analysis"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Significance Level (%) "
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblNext)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(8, 304)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(440, 72)
        Me.GroupBox5.TabIndex = 43
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Segmentation/Targeting Data Selection"
        '
        'lblNext
        '
        Me.lblNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNext.Location = New System.Drawing.Point(16, 32)
        Me.lblNext.Name = "lblNext"
        Me.lblNext.Size = New System.Drawing.Size(416, 32)
        Me.lblNext.TabIndex = 28
        Me.lblNext.Text = "Next, you will be asked to select Cell Ranges for Segmentation Data (with the fir" & _
            "st column containing respondents' ids) and Discriminant Data."
        '
        'checkSaveRanges
        '
        Me.checkSaveRanges.Location = New System.Drawing.Point(8, 400)
        Me.checkSaveRanges.Name = "checkSaveRanges"
        Me.checkSaveRanges.Size = New System.Drawing.Size(224, 24)
        Me.checkSaveRanges.TabIndex = 42
        Me.checkSaveRanges.Text = "Save choices in current spreadsheet"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(280, 400)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 41
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(368, 400)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 40
        Me.btnOK.Text = "&Next >"
        '
        'ErrorProviderNumClust
        '
        Me.ErrorProviderNumClust.ContainerControl = Me
        '
        'frmClustAnalysis
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(458, 431)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.checkSaveRanges)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Cluster/Running_Analysis.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClustAnalysis"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup Segmentation/Targeting"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numClusters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numSignificance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.ErrorProviderNumClust, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
