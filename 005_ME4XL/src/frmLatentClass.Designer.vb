<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLatentClass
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLatentClass))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.numSeg = New System.Windows.Forms.NumericUpDown()
        Me.numSolutions = New System.Windows.Forms.NumericUpDown()
        Me.chkNumSeg = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabVariables = New System.Windows.Forms.TabPage()
        Me.scrPanel = New System.Windows.Forms.Panel()
        Me.tabAdvanced = New System.Windows.Forms.TabPage()
        Me.chk_SaveChoice = New System.Windows.Forms.CheckBox()
        Me.numCritSelect = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbAIC = New System.Windows.Forms.RadioButton()
        Me.rbLogLikelihood = New System.Windows.Forms.RadioButton()
        Me.lblSeed = New System.Windows.Forms.Label()
        Me.numSeed = New System.Windows.Forms.NumericUpDown()
        Me.lblSig = New System.Windows.Forms.Label()
        Me.numSig = New System.Windows.Forms.NumericUpDown()
        Me.chkStartJ = New System.Windows.Forms.CheckBox()
        Me.numStartJ = New System.Windows.Forms.NumericUpDown()
        Me.chkDiscrim = New System.Windows.Forms.CheckBox()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.numSeg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSolutions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.tabVariables.SuspendLayout()
        Me.tabAdvanced.SuspendLayout()
        CType(Me.numCritSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numSeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSig, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartJ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 277)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'numSeg
        '
        Me.numSeg.Enabled = False
        Me.numSeg.Location = New System.Drawing.Point(277, 28)
        Me.numSeg.Name = "numSeg"
        Me.numSeg.Size = New System.Drawing.Size(120, 20)
        Me.numSeg.TabIndex = 1
        Me.numSeg.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'numSolutions
        '
        Me.numSolutions.Location = New System.Drawing.Point(277, 80)
        Me.numSolutions.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSolutions.Name = "numSolutions"
        Me.numSolutions.Size = New System.Drawing.Size(120, 20)
        Me.numSolutions.TabIndex = 2
        Me.numSolutions.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkNumSeg
        '
        Me.chkNumSeg.AutoSize = True
        Me.chkNumSeg.Location = New System.Drawing.Point(6, 29)
        Me.chkNumSeg.Name = "chkNumSeg"
        Me.chkNumSeg.Size = New System.Drawing.Size(224, 17)
        Me.chkNumSeg.TabIndex = 3
        Me.chkNumSeg.Text = "Choose the maximum number of segments"
        Me.chkNumSeg.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Number of non-duplicate solutions to save"
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabVariables)
        Me.tabMain.Controls.Add(Me.tabAdvanced)
        Me.tabMain.Location = New System.Drawing.Point(12, 12)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(411, 262)
        Me.tabMain.TabIndex = 5
        '
        'tabVariables
        '
        Me.tabVariables.Controls.Add(Me.scrPanel)
        Me.tabVariables.Location = New System.Drawing.Point(4, 22)
        Me.tabVariables.Name = "tabVariables"
        Me.tabVariables.Padding = New System.Windows.Forms.Padding(3)
        Me.tabVariables.Size = New System.Drawing.Size(403, 236)
        Me.tabVariables.TabIndex = 0
        Me.tabVariables.Text = "Variables"
        Me.tabVariables.UseVisualStyleBackColor = True
        '
        'scrPanel
        '
        Me.scrPanel.AutoScroll = True
        Me.scrPanel.Location = New System.Drawing.Point(3, 6)
        Me.scrPanel.Name = "scrPanel"
        Me.scrPanel.Size = New System.Drawing.Size(394, 224)
        Me.scrPanel.TabIndex = 0
        '
        'tabAdvanced
        '
        Me.tabAdvanced.Controls.Add(Me.chk_SaveChoice)
        Me.tabAdvanced.Controls.Add(Me.numCritSelect)
        Me.tabAdvanced.Controls.Add(Me.GroupBox1)
        Me.tabAdvanced.Controls.Add(Me.lblSeed)
        Me.tabAdvanced.Controls.Add(Me.numSeed)
        Me.tabAdvanced.Controls.Add(Me.lblSig)
        Me.tabAdvanced.Controls.Add(Me.numSig)
        Me.tabAdvanced.Controls.Add(Me.chkStartJ)
        Me.tabAdvanced.Controls.Add(Me.numStartJ)
        Me.tabAdvanced.Controls.Add(Me.chkDiscrim)
        Me.tabAdvanced.Controls.Add(Me.Label1)
        Me.tabAdvanced.Controls.Add(Me.chkNumSeg)
        Me.tabAdvanced.Controls.Add(Me.numSolutions)
        Me.tabAdvanced.Controls.Add(Me.numSeg)
        Me.tabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvanced.Name = "tabAdvanced"
        Me.tabAdvanced.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvanced.Size = New System.Drawing.Size(403, 236)
        Me.tabAdvanced.TabIndex = 1
        Me.tabAdvanced.Text = "Options"
        Me.tabAdvanced.UseVisualStyleBackColor = True
        '
        'chk_SaveChoice
        '
        Me.chk_SaveChoice.Location = New System.Drawing.Point(6, 210)
        Me.chk_SaveChoice.Name = "chk_SaveChoice"
        Me.chk_SaveChoice.Size = New System.Drawing.Size(391, 20)
        Me.chk_SaveChoice.TabIndex = 16
        Me.chk_SaveChoice.Text = "Save choices in current spreadsheet"
        '
        'numCritSelect
        '
        Me.numCritSelect.Location = New System.Drawing.Point(173, 168)
        Me.numCritSelect.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.numCritSelect.Name = "numCritSelect"
        Me.numCritSelect.Size = New System.Drawing.Size(38, 20)
        Me.numCritSelect.TabIndex = 15
        Me.numCritSelect.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.numCritSelect.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbAIC)
        Me.GroupBox1.Controls.Add(Me.rbLogLikelihood)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 129)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(161, 65)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Model selection criterion"
        '
        'rbAIC
        '
        Me.rbAIC.AutoSize = True
        Me.rbAIC.Checked = True
        Me.rbAIC.Location = New System.Drawing.Point(6, 19)
        Me.rbAIC.Name = "rbAIC"
        Me.rbAIC.Size = New System.Drawing.Size(42, 17)
        Me.rbAIC.TabIndex = 12
        Me.rbAIC.TabStop = True
        Me.rbAIC.Text = "AIC"
        Me.rbAIC.UseVisualStyleBackColor = True
        '
        'rbLogLikelihood
        '
        Me.rbLogLikelihood.AutoSize = True
        Me.rbLogLikelihood.Location = New System.Drawing.Point(6, 42)
        Me.rbLogLikelihood.Name = "rbLogLikelihood"
        Me.rbLogLikelihood.Size = New System.Drawing.Size(94, 17)
        Me.rbLogLikelihood.TabIndex = 13
        Me.rbLogLikelihood.Text = "Log Likelihood"
        Me.rbLogLikelihood.UseVisualStyleBackColor = True
        '
        'lblSeed
        '
        Me.lblSeed.AutoSize = True
        Me.lblSeed.Location = New System.Drawing.Point(239, 176)
        Me.lblSeed.Name = "lblSeed"
        Me.lblSeed.Size = New System.Drawing.Size(32, 13)
        Me.lblSeed.TabIndex = 11
        Me.lblSeed.Text = "Seed"
        '
        'numSeed
        '
        Me.numSeed.Location = New System.Drawing.Point(277, 174)
        Me.numSeed.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.numSeed.Name = "numSeed"
        Me.numSeed.Size = New System.Drawing.Size(120, 20)
        Me.numSeed.TabIndex = 10
        '
        'lblSig
        '
        Me.lblSig.AutoSize = True
        Me.lblSig.Location = New System.Drawing.Point(263, 109)
        Me.lblSig.Name = "lblSig"
        Me.lblSig.Size = New System.Drawing.Size(74, 13)
        Me.lblSig.TabIndex = 9
        Me.lblSig.Text = "% significance"
        '
        'numSig
        '
        Me.numSig.Location = New System.Drawing.Point(343, 107)
        Me.numSig.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.numSig.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSig.Name = "numSig"
        Me.numSig.Size = New System.Drawing.Size(54, 20)
        Me.numSig.TabIndex = 8
        Me.numSig.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkStartJ
        '
        Me.chkStartJ.AutoSize = True
        Me.chkStartJ.Location = New System.Drawing.Point(6, 55)
        Me.chkStartJ.Name = "chkStartJ"
        Me.chkStartJ.Size = New System.Drawing.Size(149, 17)
        Me.chkStartJ.TabIndex = 7
        Me.chkStartJ.Text = "Set starting # of segments"
        Me.chkStartJ.UseVisualStyleBackColor = True
        '
        'numStartJ
        '
        Me.numStartJ.Location = New System.Drawing.Point(277, 54)
        Me.numStartJ.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numStartJ.Name = "numStartJ"
        Me.numStartJ.Size = New System.Drawing.Size(120, 20)
        Me.numStartJ.TabIndex = 6
        Me.numStartJ.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'chkDiscrim
        '
        Me.chkDiscrim.AutoSize = True
        Me.chkDiscrim.Location = New System.Drawing.Point(6, 108)
        Me.chkDiscrim.Name = "chkDiscrim"
        Me.chkDiscrim.Size = New System.Drawing.Size(155, 17)
        Me.chkDiscrim.TabIndex = 5
        Me.chkDiscrim.Text = "Run Discrimination Analysis"
        Me.chkDiscrim.UseVisualStyleBackColor = True
        '
        'frmLatentClass
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 315)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Cluster\Running_Latent_Class.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLatentClass"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Latent Class Segmentation"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.numSeg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSolutions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.tabVariables.ResumeLayout(False)
        Me.tabAdvanced.ResumeLayout(False)
        Me.tabAdvanced.PerformLayout()
        CType(Me.numCritSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numSeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSig, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartJ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents numSeg As System.Windows.Forms.NumericUpDown
    Friend WithEvents numSolutions As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkNumSeg As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabVariables As System.Windows.Forms.TabPage
    Friend WithEvents scrPanel As System.Windows.Forms.Panel
    Friend WithEvents tabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents chkDiscrim As System.Windows.Forms.CheckBox
    Friend WithEvents chkStartJ As System.Windows.Forms.CheckBox
    Friend WithEvents numStartJ As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSig As System.Windows.Forms.Label
    Friend WithEvents numSig As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSeed As System.Windows.Forms.Label
    Friend WithEvents numSeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbLogLikelihood As System.Windows.Forms.RadioButton
    Friend WithEvents rbAIC As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents numCritSelect As System.Windows.Forms.NumericUpDown
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents chk_SaveChoice As System.Windows.Forms.CheckBox

End Class
