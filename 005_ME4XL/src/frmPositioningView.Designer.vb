<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPositioningView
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

    Friend WithEvents radioFirstChoice As System.Windows.Forms.RadioButton
    Friend WithEvents radioShare As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxAddChart As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddChart As System.Windows.Forms.Button
    Friend WithEvents cbAttributes As System.Windows.Forms.CheckBox
    Friend WithEvents cbPreferences As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPositioningView))
        Me.radioFirstChoice = New System.Windows.Forms.RadioButton
        Me.radioShare = New System.Windows.Forms.RadioButton
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.GroupBoxAddChart = New System.Windows.Forms.GroupBox
        Me.cbPreferences = New System.Windows.Forms.CheckBox
        Me.cbAttributes = New System.Windows.Forms.CheckBox
        Me.btnAddChart = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBoxAddChart.SuspendLayout()
        Me.SuspendLayout()
        '
        'radioFirstChoice
        '
        Me.radioFirstChoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider4Me.SetHelpKeyword(Me.radioFirstChoice, "Positioning/Market_Share_Estimation_Methods.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.radioFirstChoice, System.Windows.Forms.HelpNavigator.Topic)
        Me.radioFirstChoice.Location = New System.Drawing.Point(8, 24)
        Me.radioFirstChoice.Name = "radioFirstChoice"
        Me.HelpProvider4Me.SetShowHelp(Me.radioFirstChoice, True)
        Me.radioFirstChoice.TabIndex = 0
        Me.radioFirstChoice.Text = "First Choice"
        '
        'radioShare
        '
        Me.radioShare.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider4Me.SetHelpKeyword(Me.radioShare, "Positioning\Market_Share_Estimation_Methods.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me.radioShare, System.Windows.Forms.HelpNavigator.Topic)
        Me.radioShare.Location = New System.Drawing.Point(8, 48)
        Me.radioShare.Name = "radioShare"
        Me.HelpProvider4Me.SetShowHelp(Me.radioShare, True)
        Me.radioShare.Size = New System.Drawing.Size(172, 24)
        Me.radioShare.TabIndex = 1
        Me.radioShare.Text = "Share of Preference"
        '
        'HelpProvider4Me
        '
        Me.HelpProvider4Me.HelpNamespace = "C:\Program Files\ValraRo, Inc\Dolphin\Dolphin.CHM"
        '
        'GroupBoxAddChart
        '
        Me.GroupBoxAddChart.Controls.Add(Me.cbPreferences)
        Me.GroupBoxAddChart.Controls.Add(Me.cbAttributes)
        Me.GroupBoxAddChart.Controls.Add(Me.btnAddChart)
        Me.GroupBoxAddChart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxAddChart.Location = New System.Drawing.Point(8, 88)
        Me.GroupBoxAddChart.Name = "GroupBoxAddChart"
        Me.GroupBoxAddChart.Size = New System.Drawing.Size(328, 72)
        Me.GroupBoxAddChart.TabIndex = 2
        Me.GroupBoxAddChart.TabStop = False
        Me.GroupBoxAddChart.Text = "Add New Chart"
        '
        'cbPreferences
        '
        Me.cbPreferences.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbPreferences.Location = New System.Drawing.Point(8, 40)
        Me.cbPreferences.Name = "cbPreferences"
        Me.cbPreferences.Size = New System.Drawing.Size(168, 24)
        Me.cbPreferences.TabIndex = 2
        Me.cbPreferences.Text = "Display Preferences"
        '
        'cbAttributes
        '
        Me.cbAttributes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAttributes.Location = New System.Drawing.Point(8, 16)
        Me.cbAttributes.Name = "cbAttributes"
        Me.cbAttributes.Size = New System.Drawing.Size(168, 24)
        Me.cbAttributes.TabIndex = 1
        Me.cbAttributes.Text = "Display Attributes"
        '
        'btnAddChart
        '
        Me.btnAddChart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddChart.Location = New System.Drawing.Point(208, 40)
        Me.btnAddChart.Name = "btnAddChart"
        Me.btnAddChart.Size = New System.Drawing.Size(112, 23)
        Me.btnAddChart.TabIndex = 0
        Me.btnAddChart.Text = "Create New Chart"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Please choose method for determining market share"
        '
        'frmPositioningView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(346, 167)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBoxAddChart)
        Me.Controls.Add(Me.radioShare)
        Me.Controls.Add(Me.radioFirstChoice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Positioning\Options_in_Positioning_Map.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPositioningView"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Positioning Chart Options"
        Me.GroupBoxAddChart.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
