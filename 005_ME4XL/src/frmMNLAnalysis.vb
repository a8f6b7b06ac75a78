' Keeps an analysis options dialog's dependent controls consistent. The hold-out and more-cases
' checkboxes together decide whether the percentage and last-case options can be used, and the
' latent segment maximum turns the EM tolerance group on or off. The Advanced button switches the
' form between half and full width, and Load halves it first so the narrow layout matches
' bAdvancedShowing being False.
Imports Pelrira.PLUS
Public Class frmMNLAnalysis
    Private bAdvancedShowing As Boolean  '= dialog is wide

    ''' <summary>
    ''' Setting True disables the save-choice checkbox and False enables it; there is no getter.
    ''' </summary>
    Public WriteOnly Property DisableSavingChoice() As Boolean
        Set(ByVal value As Boolean)
            chk_SaveChoice.Enabled = Not value
        End Set
    End Property

    Private Sub chk_MoreCases_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_MoreCases.CheckedChanged
        If chk_MoreCases.Checked And chk_HoldOutSample.Checked Then
            rd_LastCase.Enabled = True
        Else
            rd_LastCase.Enabled = False
            rd_LastCase.Checked = False
            ' Calling the hold-out handler directly re-syncs the percentage controls after the
            ' last-case option is cleared; Nothing is passed because that handler never reads its
            ' arguments.
            chk_HoldOutSample_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub chk_HoldOutSample_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_HoldOutSample.CheckedChanged
        rd_AsPercentage.Enabled = chk_HoldOutSample.Checked
        ' Checking hold-out also selects the percentage option by default, and unchecking it
        ' clears that option.
        rd_AsPercentage.Checked = chk_HoldOutSample.Checked
        num_HoldoutPercent.Enabled = chk_HoldOutSample.Checked
        If chk_MoreCases.Checked And chk_HoldOutSample.Checked Then
            rd_LastCase.Enabled = True
        Else
            rd_LastCase.Enabled = False
        End If
    End Sub

    Private Sub frmMNLAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"

        bAdvancedShowing = False
        ' CInt rounds half to even, so a width of 601 becomes 300 here and doubles back to 600 in
        ' btnAdvanced_Click.
        Width = CInt(Width / 2)
        UpdateLCOpts()

        ToolTip1.SetToolTip(numRuns, "Save time by doing multiple runs at once with these parameters.")
        ToolTip1.SetToolTip(numTObj, "Objective Function tolerance for M-step of algorithm.")
        ToolTip1.SetToolTip(numTGrad, "Gradient tolerance for E-step of algorithm.")
        ToolTip1.SetToolTip(numTLog, "Log-Likelihood tolerance for E-step of algorithm.")
        ToolTip1.SetToolTip(numTPar, "Parameter tolerance for E-step of algorithm.")
        ToolTip1.SetToolTip(chk_GenerateConstants, "Add dummy variables to the data set.")
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click
        If bAdvancedShowing Then
            bAdvancedShowing = False
            btnAdvanced.Text = "Advanced >"
            Width = CInt(Width / 2)
        Else
            bAdvancedShowing = True
            btnAdvanced.Text = "< Advanced"
            Width = Width * 2
        End If
    End Sub
    Private Sub UpdateLCOpts()
        ' The EM options group is enabled only when the maximum is above 1, so a value of 1 leaves
        ' it disabled.
        If numLatentSegMax.Value > 1 Then
            grpEMopts.Enabled = True
        Else
            grpEMopts.Enabled = False
        End If
    End Sub
    Private Sub numLatentSegMax_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numLatentSegMax.ValueChanged
        UpdateLCOpts()
    End Sub
End Class
