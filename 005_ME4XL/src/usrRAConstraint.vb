''' <summary>
''' Ticks the maximum checkbox whenever the maximum field is typed into or changed, so editing a
''' maximum also enables it. Keystrokes redraw the checkbox at once.
''' </summary>
Public Class usrRAConstraint

    Private Sub lblSegmentName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSegmentName.Click

    End Sub


    Private Sub numMaximum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles numMaximum.KeyPress
        cbMaximum.Checked = True
        cbMaximum.Update()
    End Sub

    Private Sub numMaximum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMaximum.ValueChanged
        cbMaximum.Checked = True
    End Sub
End Class
