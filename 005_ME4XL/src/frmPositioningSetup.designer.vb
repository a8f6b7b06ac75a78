<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPositioningSetup
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents rb3dim As System.Windows.Forms.RadioButton
	Friend WithEvents gbMapType As System.Windows.Forms.GroupBox
	Friend WithEvents rbPerceptual As System.Windows.Forms.RadioButton
	Friend WithEvents rbPrefMapVector As System.Windows.Forms.RadioButton
	Friend WithEvents rbPrefMapIdeal As System.Windows.Forms.RadioButton
	Friend WithEvents rbIdealPointOnly As System.Windows.Forms.RadioButton
	Friend WithEvents btnOk As System.Windows.Forms.Button
	Friend WithEvents btnAdvanced As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPositioningSetup))
        Me.rb3dim = New System.Windows.Forms.RadioButton()
        Me.gbMapType = New System.Windows.Forms.GroupBox()
        Me.rbIdealPointOnly = New System.Windows.Forms.RadioButton()
        Me.rbPrefMapIdeal = New System.Windows.Forms.RadioButton()
        Me.rbPrefMapVector = New System.Windows.Forms.RadioButton()
        Me.rbPerceptual = New System.Windows.Forms.RadioButton()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rb2dim = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chk3Dinteractive = New System.Windows.Forms.CheckBox()
        Me.rbMapPerceptual = New System.Windows.Forms.RadioButton()
        Me.rbMapPreference = New System.Windows.Forms.RadioButton()
        Me.rbMapBoth = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numMinAttrVar = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numMinPrefVar = New System.Windows.Forms.NumericUpDown()
        Me.rbPrefTypeVector = New System.Windows.Forms.RadioButton()
        Me.rbPrefTypeIdeal = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblNext = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.checkSaveRanges = New System.Windows.Forms.CheckBox()
        Me.lblSeed = New System.Windows.Forms.Label()
        Me.numSeed = New System.Windows.Forms.NumericUpDown()
        Me.numIterations = New System.Windows.Forms.NumericUpDown()
        Me.numThreshold = New System.Windows.Forms.NumericUpDown()
        Me.numStartingPoints = New System.Windows.Forms.NumericUpDown()
        Me.lblNumStarts = New System.Windows.Forms.Label()
        Me.chkSegmentationData = New System.Windows.Forms.CheckBox()
        Me.gbMapType.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.numMinAttrVar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMinPrefVar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numSeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numIterations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartingPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rb3dim
        '
        resources.ApplyResources(Me.rb3dim, "rb3dim")
        Me.rb3dim.BackColor = System.Drawing.SystemColors.Control
        Me.rb3dim.Checked = True
        Me.HelpProvider4Me.SetHelpKeyword(Me.rb3dim, resources.GetString("rb3dim.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rb3dim, CType(resources.GetObject("rb3dim.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rb3dim.Name = "rb3dim"
        Me.HelpProvider4Me.SetShowHelp(Me.rb3dim, CType(resources.GetObject("rb3dim.ShowHelp"), Boolean))
        Me.rb3dim.TabStop = True
        Me.rb3dim.UseVisualStyleBackColor = False
        '
        'gbMapType
        '
        Me.gbMapType.Controls.Add(Me.rbIdealPointOnly)
        Me.gbMapType.Controls.Add(Me.rbPrefMapIdeal)
        Me.gbMapType.Controls.Add(Me.rbPrefMapVector)
        Me.gbMapType.Controls.Add(Me.rbPerceptual)
        Me.gbMapType.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.gbMapType, "gbMapType")
        Me.gbMapType.Name = "gbMapType"
        Me.HelpProvider4Me.SetShowHelp(Me.gbMapType, CType(resources.GetObject("gbMapType.ShowHelp"), Boolean))
        Me.gbMapType.TabStop = False
        '
        'rbIdealPointOnly
        '
        resources.ApplyResources(Me.rbIdealPointOnly, "rbIdealPointOnly")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbIdealPointOnly, resources.GetString("rbIdealPointOnly.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbIdealPointOnly, CType(resources.GetObject("rbIdealPointOnly.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbIdealPointOnly.Name = "rbIdealPointOnly"
        Me.HelpProvider4Me.SetShowHelp(Me.rbIdealPointOnly, CType(resources.GetObject("rbIdealPointOnly.ShowHelp"), Boolean))
        '
        'rbPrefMapIdeal
        '
        resources.ApplyResources(Me.rbPrefMapIdeal, "rbPrefMapIdeal")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbPrefMapIdeal, resources.GetString("rbPrefMapIdeal.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbPrefMapIdeal, CType(resources.GetObject("rbPrefMapIdeal.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbPrefMapIdeal.Name = "rbPrefMapIdeal"
        Me.HelpProvider4Me.SetShowHelp(Me.rbPrefMapIdeal, CType(resources.GetObject("rbPrefMapIdeal.ShowHelp"), Boolean))
        '
        'rbPrefMapVector
        '
        resources.ApplyResources(Me.rbPrefMapVector, "rbPrefMapVector")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbPrefMapVector, resources.GetString("rbPrefMapVector.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbPrefMapVector, CType(resources.GetObject("rbPrefMapVector.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbPrefMapVector.Name = "rbPrefMapVector"
        Me.HelpProvider4Me.SetShowHelp(Me.rbPrefMapVector, CType(resources.GetObject("rbPrefMapVector.ShowHelp"), Boolean))
        '
        'rbPerceptual
        '
        Me.rbPerceptual.Checked = True
        resources.ApplyResources(Me.rbPerceptual, "rbPerceptual")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbPerceptual, resources.GetString("rbPerceptual.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbPerceptual, CType(resources.GetObject("rbPerceptual.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbPerceptual.Name = "rbPerceptual"
        Me.HelpProvider4Me.SetShowHelp(Me.rbPerceptual, CType(resources.GetObject("rbPerceptual.ShowHelp"), Boolean))
        Me.rbPerceptual.TabStop = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.HelpProvider4Me.SetHelpString(Me.btnOk, resources.GetString("btnOk.HelpString"))
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.HelpProvider4Me.SetShowHelp(Me.btnOk, CType(resources.GetObject("btnOk.ShowHelp"), Boolean))
        '
        'HelpProvider4Me
        '
        resources.ApplyResources(Me.HelpProvider4Me, "HelpProvider4Me")
        '
        'btnAdvanced
        '
        resources.ApplyResources(Me.btnAdvanced, "btnAdvanced")
        Me.HelpProvider4Me.SetHelpNavigator(Me.btnAdvanced, CType(resources.GetObject("btnAdvanced.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.HelpProvider4Me.SetShowHelp(Me.btnAdvanced, CType(resources.GetObject("btnAdvanced.ShowHelp"), Boolean))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkSegmentationData)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider4Me.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chk3Dinteractive)
        Me.Panel1.Controls.Add(Me.rb3dim)
        Me.Panel1.Controls.Add(Me.rb2dim)
        Me.Panel1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider4Me.SetShowHelp(Me.Panel1, CType(resources.GetObject("Panel1.ShowHelp"), Boolean))
        '
        'rb2dim
        '
        resources.ApplyResources(Me.rb2dim, "rb2dim")
        Me.rb2dim.BackColor = System.Drawing.SystemColors.Control
        Me.HelpProvider4Me.SetHelpKeyword(Me.rb2dim, resources.GetString("rb2dim.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rb2dim, CType(resources.GetObject("rb2dim.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rb2dim.Name = "rb2dim"
        Me.HelpProvider4Me.SetShowHelp(Me.rb2dim, CType(resources.GetObject("rb2dim.ShowHelp"), Boolean))
        Me.rb2dim.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.HelpProvider4Me.SetHelpKeyword(Me.Label1, resources.GetString("Label1.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.Label1, CType(resources.GetObject("Label1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.Label1.Name = "Label1"
        Me.HelpProvider4Me.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbMapPerceptual)
        Me.Panel2.Controls.Add(Me.rbMapPreference)
        Me.Panel2.Controls.Add(Me.rbMapBoth)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        Me.HelpProvider4Me.SetShowHelp(Me.Panel2, CType(resources.GetObject("Panel2.ShowHelp"), Boolean))
        '
        'chk3Dinteractive
        '
        resources.ApplyResources(Me.chk3Dinteractive, "chk3Dinteractive")
        Me.chk3Dinteractive.Checked = True
        Me.chk3Dinteractive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk3Dinteractive.Name = "chk3Dinteractive"
        Me.chk3Dinteractive.UseVisualStyleBackColor = True
        '
        'rbMapPerceptual
        '
        Me.rbMapPerceptual.Checked = True
        resources.ApplyResources(Me.rbMapPerceptual, "rbMapPerceptual")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapPerceptual, resources.GetString("rbMapPerceptual.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapPerceptual, CType(resources.GetObject("rbMapPerceptual.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbMapPerceptual.Name = "rbMapPerceptual"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapPerceptual, CType(resources.GetObject("rbMapPerceptual.ShowHelp"), Boolean))
        Me.rbMapPerceptual.TabStop = True
        '
        'rbMapPreference
        '
        resources.ApplyResources(Me.rbMapPreference, "rbMapPreference")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapPreference, resources.GetString("rbMapPreference.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapPreference, CType(resources.GetObject("rbMapPreference.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbMapPreference.Name = "rbMapPreference"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapPreference, CType(resources.GetObject("rbMapPreference.ShowHelp"), Boolean))
        '
        'rbMapBoth
        '
        resources.ApplyResources(Me.rbMapBoth, "rbMapBoth")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbMapBoth, resources.GetString("rbMapBoth.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbMapBoth, CType(resources.GetObject("rbMapBoth.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbMapBoth.Name = "rbMapBoth"
        Me.HelpProvider4Me.SetShowHelp(Me.rbMapBoth, CType(resources.GetObject("rbMapBoth.ShowHelp"), Boolean))
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.numMinAttrVar)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.numMinPrefVar)
        Me.GroupBox5.Controls.Add(Me.rbPrefTypeVector)
        Me.GroupBox5.Controls.Add(Me.rbPrefTypeIdeal)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.HelpProvider4Me.SetShowHelp(Me.GroupBox5, CType(resources.GetObject("GroupBox5.ShowHelp"), Boolean))
        Me.GroupBox5.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.HelpProvider4Me.SetShowHelp(Me.Label7, CType(resources.GetObject("Label7.ShowHelp"), Boolean))
        '
        'numMinAttrVar
        '
        resources.ApplyResources(Me.numMinAttrVar, "numMinAttrVar")
        Me.numMinAttrVar.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numMinAttrVar.Name = "numMinAttrVar"
        Me.HelpProvider4Me.SetShowHelp(Me.numMinAttrVar, CType(resources.GetObject("numMinAttrVar.ShowHelp"), Boolean))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'numMinPrefVar
        '
        resources.ApplyResources(Me.numMinPrefVar, "numMinPrefVar")
        Me.numMinPrefVar.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numMinPrefVar.Name = "numMinPrefVar"
        '
        'rbPrefTypeVector
        '
        Me.rbPrefTypeVector.Checked = True
        resources.ApplyResources(Me.rbPrefTypeVector, "rbPrefTypeVector")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbPrefTypeVector, resources.GetString("rbPrefTypeVector.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbPrefTypeVector, CType(resources.GetObject("rbPrefTypeVector.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbPrefTypeVector.Name = "rbPrefTypeVector"
        Me.HelpProvider4Me.SetShowHelp(Me.rbPrefTypeVector, CType(resources.GetObject("rbPrefTypeVector.ShowHelp"), Boolean))
        Me.rbPrefTypeVector.TabStop = True
        '
        'rbPrefTypeIdeal
        '
        resources.ApplyResources(Me.rbPrefTypeIdeal, "rbPrefTypeIdeal")
        Me.HelpProvider4Me.SetHelpKeyword(Me.rbPrefTypeIdeal, resources.GetString("rbPrefTypeIdeal.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me.rbPrefTypeIdeal, CType(resources.GetObject("rbPrefTypeIdeal.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.rbPrefTypeIdeal.Name = "rbPrefTypeIdeal"
        Me.HelpProvider4Me.SetShowHelp(Me.rbPrefTypeIdeal, CType(resources.GetObject("rbPrefTypeIdeal.ShowHelp"), Boolean))
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblNext)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider4Me.SetShowHelp(Me.GroupBox3, CType(resources.GetObject("GroupBox3.ShowHelp"), Boolean))
        Me.GroupBox3.TabStop = False
        '
        'lblNext
        '
        resources.ApplyResources(Me.lblNext, "lblNext")
        Me.lblNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNext.Name = "lblNext"
        Me.HelpProvider4Me.SetShowHelp(Me.lblNext, CType(resources.GetObject("lblNext.ShowHelp"), Boolean))
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.HelpProvider4Me.SetShowHelp(Me.btnCancel, CType(resources.GetObject("btnCancel.ShowHelp"), Boolean))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.HelpProvider4Me.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.HelpProvider4Me.SetShowHelp(Me.Label3, CType(resources.GetObject("Label3.ShowHelp"), Boolean))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.HelpProvider4Me.SetShowHelp(Me.Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
        '
        'checkSaveRanges
        '
        resources.ApplyResources(Me.checkSaveRanges, "checkSaveRanges")
        Me.checkSaveRanges.Name = "checkSaveRanges"
        Me.HelpProvider4Me.SetShowHelp(Me.checkSaveRanges, CType(resources.GetObject("checkSaveRanges.ShowHelp"), Boolean))
        '
        'lblSeed
        '
        resources.ApplyResources(Me.lblSeed, "lblSeed")
        Me.lblSeed.Name = "lblSeed"
        Me.HelpProvider4Me.SetShowHelp(Me.lblSeed, CType(resources.GetObject("lblSeed.ShowHelp"), Boolean))
        '
        'numSeed
        '
        resources.ApplyResources(Me.numSeed, "numSeed")
        Me.numSeed.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.numSeed.Name = "numSeed"
        Me.HelpProvider4Me.SetShowHelp(Me.numSeed, CType(resources.GetObject("numSeed.ShowHelp"), Boolean))
        Me.numSeed.Value = New Decimal(New Integer() {2006, 0, 0, 0})
        '
        'numIterations
        '
        resources.ApplyResources(Me.numIterations, "numIterations")
        Me.numIterations.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numIterations.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numIterations.Name = "numIterations"
        Me.HelpProvider4Me.SetShowHelp(Me.numIterations, CType(resources.GetObject("numIterations.ShowHelp"), Boolean))
        Me.numIterations.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'numThreshold
        '
        Me.numThreshold.DecimalPlaces = 5
        resources.ApplyResources(Me.numThreshold, "numThreshold")
        Me.numThreshold.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numThreshold.Name = "numThreshold"
        Me.HelpProvider4Me.SetShowHelp(Me.numThreshold, CType(resources.GetObject("numThreshold.ShowHelp"), Boolean))
        Me.numThreshold.Value = New Decimal(New Integer() {1, 0, 0, 131072})
        '
        'numStartingPoints
        '
        resources.ApplyResources(Me.numStartingPoints, "numStartingPoints")
        Me.numStartingPoints.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.numStartingPoints.Name = "numStartingPoints"
        Me.HelpProvider4Me.SetShowHelp(Me.numStartingPoints, CType(resources.GetObject("numStartingPoints.ShowHelp"), Boolean))
        Me.numStartingPoints.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblNumStarts
        '
        resources.ApplyResources(Me.lblNumStarts, "lblNumStarts")
        Me.lblNumStarts.Name = "lblNumStarts"
        Me.HelpProvider4Me.SetShowHelp(Me.lblNumStarts, CType(resources.GetObject("lblNumStarts.ShowHelp"), Boolean))
        '
        'chkSegmentationData
        '
        resources.ApplyResources(Me.chkSegmentationData, "chkSegmentationData")
        Me.chkSegmentationData.Name = "chkSegmentationData"
        Me.HelpProvider4Me.SetShowHelp(Me.chkSegmentationData, CType(resources.GetObject("chkSegmentationData.ShowHelp"), Boolean))
        Me.chkSegmentationData.UseVisualStyleBackColor = True
        '
        'frmPositioningSetup
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblNumStarts)
        Me.Controls.Add(Me.numStartingPoints)
        Me.Controls.Add(Me.numThreshold)
        Me.Controls.Add(Me.numIterations)
        Me.Controls.Add(Me.numSeed)
        Me.Controls.Add(Me.lblSeed)
        Me.Controls.Add(Me.checkSaveRanges)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnAdvanced)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gbMapType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.HelpProvider4Me.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPositioningSetup"
        Me.HelpProvider4Me.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.gbMapType.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.numMinAttrVar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMinPrefVar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.numSeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numIterations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartingPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rbMapBoth As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapPreference As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapPerceptual As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrefTypeVector As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrefTypeIdeal As System.Windows.Forms.RadioButton
    Friend WithEvents rb2dim As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents checkSaveRanges As System.Windows.Forms.CheckBox
    Friend WithEvents lblNext As System.Windows.Forms.Label
    Friend WithEvents lblSeed As System.Windows.Forms.Label
    Friend WithEvents numSeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents numIterations As System.Windows.Forms.NumericUpDown
    Friend WithEvents numThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents numStartingPoints As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk3Dinteractive As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numMinPrefVar As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents numMinAttrVar As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSegmentationData As System.Windows.Forms.CheckBox
    Friend WithEvents lblNumStarts As System.Windows.Forms.Label
End Class
