Partial Class genStudyDesignTmplWizMain

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend WithEvents HelpProvider4Me1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(genStudyDesignTmplWizMain))
        Me.HelpProvider4Me1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'genStudyDesignTmplWizMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(406, 552)
        Me.HelpProvider4Me1.SetHelpKeyword(Me, "Conjoint/Create_Study_Design_Template.htm")
        Me.HelpProvider4Me1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "genStudyDesignTmplWizMain"
        Me.HelpProvider4Me1.SetShowHelp(Me, True)
        Me.Text = "Create Conjoint Study Design"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
