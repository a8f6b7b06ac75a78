''' <summary>
''' Runs a three-step wizard: options, then segments, then costs and margins. Each step is a child
''' control, and btnNext and btnPrevious move between steps by showing one control and hiding the
''' others. CurrentDlg records the current step. The form is widened to 580 for the
''' costs-and-margins step and given its old width back when the user leaves that step. The child
''' controls raise EnableNextButton to allow or block Next. After every move, UpdateHelpfile points
''' the help keyword at the current step.
''' </summary>
Public Class frmReAllocInteractiveTemplateOptions
    Inherits System.Windows.Forms.Form

    Private Enum TemplateDialogs
        Options = 0
        Segments = 1
        Costmargins = 2
    End Enum
    ''' <summary>
    ''' Starts at Options to match what Load shows. Every navigation branch reassigns it, and
    ''' UpdateHelpfile reads it.
    ''' </summary>
    Private CurrentDlg As TemplateDialogs = TemplateDialogs.Options
    ''' <summary>
    ''' Holds the width from just before the costs-and-margins step widened the form. It is only
    ''' read when leaving that step.
    ''' </summary>
    Private iWidthOrg As Integer

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Select Case CurrentDlg
            Case TemplateDialogs.Options
                SelectCostsMargins.Visible = False
                SelectOptions.Visible() = False
                SelectSegments.Visible() = True
                btnPrevious.Enabled = True
                ' Next stays disabled until the segments control raises EnableNextButton(True).
                btnNext.Enabled = False
                SelectSegments.txtSegment.Focus()
                CurrentDlg = TemplateDialogs.Segments
            Case TemplateDialogs.Segments
                SelectOptions.Visible = False
                SelectSegments.Visible = False
                ' The width is saved before it is overwritten, so Previous can restore it.
                iWidthOrg = Me.Width
                Me.Width = 580
                ' The page gets its parent reference and reads its settings before it becomes
                ' visible.
                SelectCostsMargins.myParent = Me
                SelectCostsMargins.ReadSettings()
                SelectCostsMargins.Visible = True
                btnPrevious.Enabled = True
                btnNext.Enabled = True
                CurrentDlg = TemplateDialogs.Costmargins
            Case TemplateDialogs.Costmargins
                ' On the last step, no page changes. Setting DialogResult ends a modal ShowDialog
                ' with OK.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

        End Select
        UpdateHelpfile()
    End Sub

    Private Sub frmReAllocInteractiveTemplateOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SelectOptions.Visible = True
        SelectOptions.txtEffortUnit.Focus()
        SelectOptions.txtEffortUnit.Focus()
        SelectOptions.txtEffortUnit.Focus()
        SelectOptions.txtEffortUnit.Focus()
        ' Previous is disabled because Options has no earlier step.
        btnPrevious.Enabled = False
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        SelectOptions.txtEffortUnit.Focus()
        SelectOptions.txtEffortUnit.Focus()

        UpdateHelpfile()

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Select Case CurrentDlg
            ' Nothing happens here, since Previous is disabled on this step.
            Case TemplateDialogs.Options
            Case TemplateDialogs.Segments
                SelectSegments.Visible = False
                SelectCostsMargins.myParent = Me
                SelectCostsMargins.Visible = False
                SelectOptions.Visible() = True
                btnPrevious.Enabled = False
                btnNext.Enabled = True
                SelectOptions.txtEffortUnit.Focus()
                CurrentDlg = TemplateDialogs.Options
            Case TemplateDialogs.Costmargins
                SelectCostsMargins.Visible = False
                SelectOptions.Visible = False
                Me.Width = iWidthOrg
                SelectSegments.Visible() = True
                btnPrevious.Enabled = True
                btnNext.Enabled = True
                SelectSegments.txtSegment.Focus()
                CurrentDlg = TemplateDialogs.Segments
        End Select
        UpdateHelpfile()
    End Sub


    ''' <summary>
    ''' One handler serves all three child controls, so whichever page is shown controls whether
    ''' Next is enabled.
    ''' </summary>
    Private Sub SelectOptions_EnableNextButton(ByVal Enable As Boolean) Handles SelectOptions.EnableNextButton, SelectCostsMargins.EnableNextButton, SelectSegments.EnableNextButton
        btnNext.Enabled = Enable
    End Sub

    ''' <summary>
    ''' Maps the current step to its help topic. It is called after Load and after every Next or
    ''' Previous click, so F1 opens the topic for the visible step.
    ''' </summary>
    Private Sub UpdateHelpfile()
        Select Case CurrentDlg
            Case TemplateDialogs.Costmargins
                HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator/Entering_Base_Scenario.htm")
            Case TemplateDialogs.Options
                HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator/Create_Template.htm")
            Case TemplateDialogs.Segments
                HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator/Adding_Segments.htm")
        End Select
    End Sub

    Private Sub SelectCostsMargins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles SelectCostsMargins.Load
    End Sub
End Class
