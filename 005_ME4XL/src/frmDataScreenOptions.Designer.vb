Option Strict On
Option Explicit On 

Partial Public Class frmDataScreenOptions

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

    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents rd_Continue As System.Windows.Forms.RadioButton
    Friend WithEvents rd_Abort As System.Windows.Forms.RadioButton
    Friend WithEvents rd_OutputResultAndAbort As System.Windows.Forms.RadioButton
    Friend WithEvents rd_DeleteAndTryAgain As System.Windows.Forms.RadioButton
    Friend WithEvents lblSubcaption As System.Windows.Forms.Label
    Friend WithEvents HelpProvider4Me As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataScreenOptions))
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.rd_Continue = New System.Windows.Forms.RadioButton
        Me.rd_Abort = New System.Windows.Forms.RadioButton
        Me.rd_OutputResultAndAbort = New System.Windows.Forms.RadioButton
        Me.rd_DeleteAndTryAgain = New System.Windows.Forms.RadioButton
        Me.HelpProvider4Me = New System.Windows.Forms.HelpProvider
        Me.lblSubcaption = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblMsg.Location = New System.Drawing.Point(8, 8)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(228, 68)
        Me.lblMsg.TabIndex = 11
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(60, 208)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(124, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        '
        'rd_Continue
        '
        Me.rd_Continue.Checked = True
        Me.rd_Continue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_Continue.Location = New System.Drawing.Point(8, 180)
        Me.rd_Continue.Name = "rd_Continue"
        Me.rd_Continue.Size = New System.Drawing.Size(228, 20)
        Me.rd_Continue.TabIndex = 9
        Me.rd_Continue.TabStop = True
        Me.rd_Continue.Text = "Continue"
        '
        'rd_Abort
        '
        Me.rd_Abort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_Abort.Location = New System.Drawing.Point(8, 148)
        Me.rd_Abort.Name = "rd_Abort"
        Me.rd_Abort.Size = New System.Drawing.Size(228, 20)
        Me.rd_Abort.TabIndex = 8
        Me.rd_Abort.Text = "Abort"
        '
        'rd_OutputResultAndAbort
        '
        Me.rd_OutputResultAndAbort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_OutputResultAndAbort.Location = New System.Drawing.Point(8, 116)
        Me.rd_OutputResultAndAbort.Name = "rd_OutputResultAndAbort"
        Me.rd_OutputResultAndAbort.Size = New System.Drawing.Size(228, 20)
        Me.rd_OutputResultAndAbort.TabIndex = 7
        Me.rd_OutputResultAndAbort.Text = "Output the result so far and abort "
        '
        'rd_DeleteAndTryAgain
        '
        Me.rd_DeleteAndTryAgain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rd_DeleteAndTryAgain.Location = New System.Drawing.Point(8, 84)
        Me.rd_DeleteAndTryAgain.Name = "rd_DeleteAndTryAgain"
        Me.rd_DeleteAndTryAgain.Size = New System.Drawing.Size(228, 20)
        Me.rd_DeleteAndTryAgain.TabIndex = 6
        Me.rd_DeleteAndTryAgain.Text = "Review pairs and choose which to delete"
        '
        'lblSubcaption
        '
        Me.lblSubcaption.Location = New System.Drawing.Point(8, 26)
        Me.lblSubcaption.Name = "lblSubcaption"
        Me.lblSubcaption.Size = New System.Drawing.Size(228, 50)
        Me.lblSubcaption.TabIndex = 12
        Me.lblSubcaption.Text = " "
        '
        'frmDataScreenOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(242, 236)
        Me.Controls.Add(Me.lblSubcaption)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.rd_Continue)
        Me.Controls.Add(Me.rd_Abort)
        Me.Controls.Add(Me.rd_OutputResultAndAbort)
        Me.Controls.Add(Me.rd_DeleteAndTryAgain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.HelpProvider4Me.SetHelpKeyword(Me, "Appendix-MVDS/Data_Screening.htm")
        Me.HelpProvider4Me.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataScreenOptions"
        Me.HelpProvider4Me.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Screening Options"
        Me.ResumeLayout(False)

    End Sub

End Class
