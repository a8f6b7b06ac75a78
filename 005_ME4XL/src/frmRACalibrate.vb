' Enables the rbAdbudg, rbExp and rbLogit choices only while cbFunction is ticked, and points the
' form's help provider at a help file in the install folder.
Imports PLUSManaged
Public Class frmRACalibrate

    Private Sub cbFunction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFunction.CheckedChanged
        If cbFunction.Checked = True Then
            rbAdbudg.Enabled = True
            rbExp.Enabled = True
            rbLogit.Enabled = True
        Else
            ' Selecting rbAdbudg before disabling means rbExp or rbLogit cannot stay selected once
            ' the choices are locked.
            rbAdbudg.Checked = True
            rbAdbudg.Enabled = False
            rbExp.Enabled = False
            rbLogit.Enabled = False
        End If
    End Sub

    Private Sub frmRACalibrate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Attach the helpfile
        Dim install As New InstallInfo
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"

    End Sub
End Class
