<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseGenStudyDesignTemplWizMain
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseGenStudyDesignTemplWizMain))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblFullCaption = New System.Windows.Forms.Label
        Me.gbAttribOrLevel = New System.Windows.Forms.GroupBox
        Me.cbForceOrdering = New System.Windows.Forms.CheckBox
        Me.cbOrdering = New System.Windows.Forms.ComboBox
        Me.btnAddToList = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.lblListOfAttribOrLevel = New System.Windows.Forms.Label
        Me.lbContents = New System.Windows.Forms.ListBox
        Me.tbEnterText = New System.Windows.Forms.TextBox
        Me.lblAttribOrLevel = New System.Windows.Forms.Label
        Me.btnPrev = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.gbAttribOrLevel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(48, 434)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 28)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'lblFullCaption
        '
        Me.lblFullCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFullCaption.Location = New System.Drawing.Point(10, 9)
        Me.lblFullCaption.Name = "lblFullCaption"
        Me.lblFullCaption.Size = New System.Drawing.Size(345, 37)
        Me.lblFullCaption.TabIndex = 14
        Me.lblFullCaption.Text = "Enter the attributes of your conjoint study"
        '
        'gbAttribOrLevel
        '
        Me.gbAttribOrLevel.Controls.Add(Me.cbForceOrdering)
        Me.gbAttribOrLevel.Controls.Add(Me.cbOrdering)
        Me.gbAttribOrLevel.Controls.Add(Me.btnAddToList)
        Me.gbAttribOrLevel.Controls.Add(Me.btnDelete)
        Me.gbAttribOrLevel.Controls.Add(Me.btnDown)
        Me.gbAttribOrLevel.Controls.Add(Me.btnUp)
        Me.gbAttribOrLevel.Controls.Add(Me.lblListOfAttribOrLevel)
        Me.gbAttribOrLevel.Controls.Add(Me.lbContents)
        Me.gbAttribOrLevel.Controls.Add(Me.tbEnterText)
        Me.gbAttribOrLevel.Controls.Add(Me.lblAttribOrLevel)
        Me.gbAttribOrLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAttribOrLevel.Location = New System.Drawing.Point(10, 55)
        Me.gbAttribOrLevel.Name = "gbAttribOrLevel"
        Me.gbAttribOrLevel.Size = New System.Drawing.Size(345, 367)
        Me.gbAttribOrLevel.TabIndex = 0
        Me.gbAttribOrLevel.TabStop = False
        Me.gbAttribOrLevel.Text = "Attributes"
        '
        'cbForceOrdering
        '
        Me.cbForceOrdering.AutoSize = True
        Me.cbForceOrdering.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbForceOrdering.Location = New System.Drawing.Point(19, 72)
        Me.cbForceOrdering.Name = "cbForceOrdering"
        Me.cbForceOrdering.Size = New System.Drawing.Size(156, 21)
        Me.cbForceOrdering.TabIndex = 14
        Me.cbForceOrdering.Text = "Force Pref Ordering"
        Me.cbForceOrdering.UseVisualStyleBackColor = True
        '
        'cbOrdering
        '
        Me.cbOrdering.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbOrdering.FormattingEnabled = True
        Me.cbOrdering.Location = New System.Drawing.Point(181, 67)
        Me.cbOrdering.Name = "cbOrdering"
        Me.cbOrdering.Size = New System.Drawing.Size(145, 25)
        Me.cbOrdering.TabIndex = 13
        '
        'btnAddToList
        '
        Me.btnAddToList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddToList.Location = New System.Drawing.Point(19, 98)
        Me.btnAddToList.Name = "btnAddToList"
        Me.btnAddToList.Size = New System.Drawing.Size(96, 28)
        Me.btnAddToList.TabIndex = 2
        Me.btnAddToList.Text = "Add to list"
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(230, 332)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(96, 28)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete"
        '
        'btnDown
        '
        Me.btnDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.Location = New System.Drawing.Point(122, 332)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(96, 28)
        Me.btnDown.TabIndex = 5
        Me.btnDown.Text = "Down"
        '
        'btnUp
        '
        Me.btnUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.Location = New System.Drawing.Point(19, 332)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(96, 28)
        Me.btnUp.TabIndex = 4
        Me.btnUp.Text = "Up"
        '
        'lblListOfAttribOrLevel
        '
        Me.lblListOfAttribOrLevel.AutoSize = True
        Me.lblListOfAttribOrLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListOfAttribOrLevel.Location = New System.Drawing.Point(17, 167)
        Me.lblListOfAttribOrLevel.Name = "lblListOfAttribOrLevel"
        Me.lblListOfAttribOrLevel.Size = New System.Drawing.Size(110, 17)
        Me.lblListOfAttribOrLevel.TabIndex = 12
        Me.lblListOfAttribOrLevel.Text = "List of Attributes"
        '
        'lbContents
        '
        Me.lbContents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbContents.ItemHeight = 17
        Me.lbContents.Location = New System.Drawing.Point(19, 186)
        Me.lbContents.Name = "lbContents"
        Me.lbContents.Size = New System.Drawing.Size(307, 106)
        Me.lbContents.TabIndex = 3
        '
        'tbEnterText
        '
        Me.tbEnterText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbEnterText.Location = New System.Drawing.Point(19, 37)
        Me.tbEnterText.Name = "tbEnterText"
        Me.tbEnterText.Size = New System.Drawing.Size(307, 23)
        Me.tbEnterText.TabIndex = 1
        '
        'lblAttribOrLevel
        '
        Me.lblAttribOrLevel.AutoSize = True
        Me.lblAttribOrLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttribOrLevel.Location = New System.Drawing.Point(17, 18)
        Me.lblAttribOrLevel.Name = "lblAttribOrLevel"
        Me.lblAttribOrLevel.Size = New System.Drawing.Size(95, 17)
        Me.lblAttribOrLevel.TabIndex = 5
        Me.lblAttribOrLevel.Text = "New attribute:"
        '
        'btnPrev
        '
        Me.btnPrev.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnPrev.Location = New System.Drawing.Point(154, 434)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(96, 28)
        Me.btnPrev.TabIndex = 8
        Me.btnPrev.Text = "< &Previous"
        '
        'btnNext
        '
        Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnNext.Location = New System.Drawing.Point(259, 434)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(96, 28)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "&Next >"
        '
        'frmBaseGenStudyDesignTemplWizMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(425, 511)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.gbAttribOrLevel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblFullCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Conjoint/Create_Study_Design_Template.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBaseGenStudyDesignTemplWizMain"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Study Design"
        Me.gbAttribOrLevel.ResumeLayout(False)
        Me.gbAttribOrLevel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFullCaption As System.Windows.Forms.Label
    Friend WithEvents gbAttribOrLevel As System.Windows.Forms.GroupBox
    Friend WithEvents lblListOfAttribOrLevel As System.Windows.Forms.Label
    Friend WithEvents lblAttribOrLevel As System.Windows.Forms.Label
    Friend WithEvents btnAddToList As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents lbContents As System.Windows.Forms.ListBox
    Friend WithEvents tbEnterText As System.Windows.Forms.TextBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents cbOrdering As System.Windows.Forms.ComboBox
    Friend WithEvents cbForceOrdering As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
End Class
