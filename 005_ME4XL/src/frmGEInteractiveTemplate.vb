' A four-step wizard dialog for building a template: items, horizontal factors, vertical factors,
' then weights. The CurrentDlg field records the current step, and the Next and Prev handlers
' branch on it. Each move shows one panel, hides the other three, moves focus and updates the F1
' help topic. Each panel raises EnableNextButton to allow or block moving forward. On the last
' step, Next closes the dialog with an OK result.
Imports ME4XL.InstallInfo
Public Class frmGEInteractiveTemplate

    ''' <summary>
    ''' Both button handlers and UpdateHelpfile branch on this value, so a new step must be added to
    ''' all three Select blocks.
    ''' </summary>
    Dim CurrentDlg As TemplateDialogs = TemplateDialogs.Items

    Private Enum TemplateDialogs
        Items
        HorizontalFactors
        VerticalFactors
        Weights
    End Enum

    ''' <summary>
    ''' On the Weights step the button caption is already OK, and pressing it sets DialogResult to
    ''' OK, which closes a modally shown form.
    ''' </summary>
    Private Sub cmd_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Next.Click
        Select Case CurrentDlg
            Case TemplateDialogs.Items
                SelItems.Visible = False
                SelVerFactors.Visible = False
                SelWeights.Visible = False
                SelHorFactors.Visible = True
                cmd_Prev.Enabled = True
                SelHorFactors.txt_Item.Focus()
                CurrentDlg = TemplateDialogs.HorizontalFactors
            Case TemplateDialogs.HorizontalFactors
                SelItems.Visible = False
                SelHorFactors.Visible = False
                SelWeights.Visible = False
                SelVerFactors.Visible = True
                SelVerFactors.txt_Item.Focus()
                CurrentDlg = TemplateDialogs.VerticalFactors
            Case TemplateDialogs.VerticalFactors
                SelItems.Visible = False
                SelHorFactors.Visible = False
                SelVerFactors.Visible = False
                SelWeights.Visible = True
                CurrentDlg = TemplateDialogs.Weights
                ' The caption changes so the final step reads as finishing; cmd_Prev_Click puts
                ' "&Next >" back when leaving Weights.
                cmd_Next.Text = "&OK"

            Case TemplateDialogs.Weights
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Select
        ' Runs after CurrentDlg has changed, so F1 help matches the step now shown.
        UpdateHelpfile()
    End Sub

    Private Sub cmd_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Prev.Click
        Select Case CurrentDlg
            ' Nothing happens on the first step, and Prev is disabled whenever this handler
            ' returns to Items.
            Case TemplateDialogs.Items

            Case TemplateDialogs.HorizontalFactors
                SelHorFactors.Visible = False
                SelVerFactors.Visible = False
                SelWeights.Visible = False
                SelItems.Visible = True
                cmd_Prev.Enabled = False
                SelItems.txt_ItemType.Focus()
                CurrentDlg = TemplateDialogs.Items
            Case TemplateDialogs.VerticalFactors
                SelItems.Visible = False
                SelVerFactors.Visible = False
                SelWeights.Visible = False
                SelHorFactors.Visible = True
                SelHorFactors.txt_Item.Focus()
                CurrentDlg = TemplateDialogs.HorizontalFactors
            Case TemplateDialogs.Weights
                SelItems.Visible = False
                SelHorFactors.Visible = False
                SelWeights.Visible = False
                SelVerFactors.Visible = True
                cmd_Next.Text = "&Next >"
                SelVerFactors.txt_Item.Focus()
                CurrentDlg = TemplateDialogs.VerticalFactors
        End Select
        UpdateHelpfile()
    End Sub

    ''' <summary>
    ''' One handler serves all four panels, so whichever panel raises the event last decides whether
    ''' Next is enabled.
    ''' </summary>
    Private Sub SelItems_EnableNextButton(ByVal Enable As Boolean) Handles SelWeights.EnableNextButton, SelVerFactors.EnableNextButton, SelItems.EnableNextButton, SelHorFactors.EnableNextButton
        cmd_Next.Enabled = Enable
    End Sub

    Private Sub frmGEInteractiveTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Matches CurrentDlg's starting value of Items.
        SelItems.Visible = True
        Dim InstallInfo As New ME4XL.InstallInfo
        HelpProvider4Me.HelpNamespace = GetPath(False) & "MExl.chm"
        UpdateHelpfile()
    End Sub

    ''' <summary>
    ''' Maps each step to a topic page inside the help file set in the Load handler.
    ''' </summary>
    Private Sub UpdateHelpfile()
        Select Case CurrentDlg
            Case TemplateDialogs.Items
                HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Add_Business_Units.htm")
            Case TemplateDialogs.HorizontalFactors
                HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Add_Business_Strengths.htm")
            Case TemplateDialogs.VerticalFactors
                HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Add_Industry_Attractiveness.htm")
            Case TemplateDialogs.Weights
                HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Weight_Sets.htm")
        End Select
    End Sub
End Class
