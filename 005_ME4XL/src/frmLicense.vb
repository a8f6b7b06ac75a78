Public Class frmLicense
  Private Sub frmLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Points the help provider at MExl.chm, appended directly to whatever path
    ' InstallInfo.GetPath(False) returns.
    HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"

    '~~> Allow user to key in license ID
    txtLicense.Focus()

  End Sub

  Private Sub cbProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbProxy.CheckedChanged
    ' The proxy label and box follow the check box, so a proxy can be typed only while it is
    ' ticked.
    lblProxy.Enabled = cbProxy.Checked
    txtProxy.Enabled = cbProxy.Checked
  End Sub

End Class
