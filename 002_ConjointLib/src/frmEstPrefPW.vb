' Lets the user choose how preferences are estimated: each radio-button handler enables or
' disables the ordering checkbox and rewrites the next-steps text.
Imports System.Windows.Forms

Public Class frmEstPrefPW
    Inherits System.Windows.Forms.Form

    Private Sub rbSelfExplicated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSelfExplicated.CheckedChanged
        ' CheckedChanged also fires on the button being cleared, so acting only when checked keeps
        ' the two handlers from overwriting each other.
        If rbSelfExplicated.Checked Then
            chkOrdering.Enabled = False
            lblNextSteps.Text = "Next, you will be asked to select ranges for the Conjoint Study Design and Respondents' Self-Reported Preferences."
        End If
    End Sub

    Private Sub rbRatings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRatings.CheckedChanged
        If rbRatings.Checked Then
            chkOrdering.Enabled = True
            lblNextSteps.Text = "Next, you will be asked to select ranges for the Conjoint Study Design, Bundles and Respondents' Ratings."
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Set before the base OnLoad call so help is configured before Load event handlers run.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub
End Class
