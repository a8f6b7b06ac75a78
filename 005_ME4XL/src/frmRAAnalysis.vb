''' <summary>
''' Sets up the analysis options form: the diagnostics and constraints checkboxes enable or disable
''' their dependent options and change the next-steps text, and loading the form points its help
''' provider at a help file under the install path.
''' </summary>
Public Class frmRAAnalysis

    Private Sub cbDiagnostics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDiagnostics.CheckedChanged
        If cbDiagnostics.Checked Then
            cbDiagBaseRec.Enabled = True
            ' Shadow is offered only when Constraints is also checked.
            cbShadow.Enabled = cbConstraints.Checked
            cbSensitivity.Enabled = True
        Else
            cbDiagBaseRec.Enabled = False
            cbShadow.Enabled = False
            cbSensitivity.Enabled = False
            cbShadow.Checked = False
            cbSensitivity.Enabled = False
        End If

    End Sub


    Private Sub cbConstraints_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbConstraints.CheckedChanged
        If cbConstraints.Checked Then
            lblNextSteps.Text = "Next, you will be asked to select Cell Ranges for Base Scenario, Recommended Scenario and Target Net Margins; and then to specify the constraints of your analysis."
        Else
            lblNextSteps.Text = "Next, you will be asked to select Cell Ranges for Base Scenario, Recommended Scenario and Target Net Margins."
        End If


        ' Rerun the diagnostics handler so that Shadow follows the new Constraints state. That
        ' handler ignores its arguments, so Nothing is passed.
        cbDiagnostics_CheckedChanged(Nothing, Nothing)

    End Sub

    Private Sub frmRAAnalysis_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
