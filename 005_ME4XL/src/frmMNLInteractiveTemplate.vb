Public Class frmMNLInteractiveTemplate

    Dim CurrentDlg As TemplateDialogs = TemplateDialogs.Options

    ''' <summary>
    ''' Steps in wizard order; Next and Previous each move exactly one step through this list.
    ''' </summary>
    Private Enum TemplateDialogs
        Options
        Alternatives
    End Enum

    ''' <summary>
    ''' Each step hides the other panel and shows its own, so only one step is ever visible.
    ''' </summary>
    Private Sub cmd_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Next.Click
        Select Case CurrentDlg
            Case TemplateDialogs.Options
                selOptions.Visible = False
                SelAlternative.Visible = True
                cmd_Prev.Enabled = True
                SelAlternative.txt_NewAlt.Focus()
                CurrentDlg = TemplateDialogs.Alternatives
                ' The last step relabels Next as OK; Previous restores the label.
                cmd_Next.Text = "&OK"

            Case TemplateDialogs.Alternatives
                ' Only the Alternatives step closes the dialog, by setting DialogResult, and the
                ' caller gets OK.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Select
        ' Runs after CurrentDlg changes so the help topic matches the step now shown.
        UpdateHelpfile()
    End Sub

    Private Sub cmd_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Prev.Click
        Select Case CurrentDlg
            ' Nothing to do here, since Previous is disabled on the first step.
            Case TemplateDialogs.Options

            Case TemplateDialogs.Alternatives
                SelAlternative.Visible = False
                selOptions.Visible = True
                cmd_Prev.Enabled = False
                ' The options always hold valid counts, whatever the alternatives step raised.
                cmd_Next.Enabled = True
                cmd_Next.Text = "&Next >"
                selOptions.num_Respondents.Focus()
                CurrentDlg = TemplateDialogs.Options
        End Select
        UpdateHelpfile()
    End Sub

    ''' <summary>
    ''' Only the alternatives step raises this; it needs two or more labels for several
    ''' alternatives.
    ''' </summary>
    Private Sub SelAlternative_EnableNextButton(ByVal Enable As Boolean) Handles SelAlternative.EnableNextButton
        cmd_Next.Enabled = Enable
    End Sub

    Private Sub frmMNLInteractiveTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The designer hides both steps; this shows the first one.
        selOptions.Visible = True
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        UpdateHelpfile()
    End Sub

    ''' <summary>
    ''' Replaces the form's designer help topic with the one for the current step.
    ''' </summary>
    Private Sub UpdateHelpfile()
        Select Case CurrentDlg
            Case TemplateDialogs.Options
                HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Create_Multinomial_Logit_Analysis_Template.htm")
            Case TemplateDialogs.Alternatives
                HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Entering_Template_Alternatives.htm")
        End Select
    End Sub
End Class
