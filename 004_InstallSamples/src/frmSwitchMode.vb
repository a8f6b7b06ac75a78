''' <summary>
''' Dialog that toggles whether the add-in loads. UpdateLabels reads LoadBehavior through RegFixer
''' and caches the result in bLoad, and the button uses that cached state to choose
''' BreakLoadBehavior or FixLoadBehavior.
''' </summary>
Public Class frmSwitchMode

    ''' <summary>
    ''' True only when GetLoadBehavior returned exactly 3, so -1 (unreadable) or any other value
    ''' counts as disabled.
    ''' </summary>
    Private bLoad As Boolean

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
    Private Sub UpdateLabels()

        If RegFixer.GetLoadBehavior() = 3 Then
            bLoad = True
            Me.lblStatus.Text = "Current Status:  Marketing Engineering for Excel loads automatically."
            Me.btnChange.Text = "Change status to Disabled"
        Else
            bLoad = False
            Me.lblStatus.Text = "Current Status:  Marketing Engineering for Excel is temporarily disabled."
            Me.btnChange.Text = "Re-Enable Marketing Engineering for Excel"
        End If
    End Sub

    Private Sub frmSwitchMode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateLabels()
        Me.lblNextExcel.Text = " "
    End Sub

    ''' <summary>
    ''' The registry is re-read after the write, so if nothing was written because the value did not
    ''' exist, the labels still show the old status.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        If bLoad = True Then
            RegFixer.BreakLoadBehavior()
            UpdateLabels()
        Else
            RegFixer.FixLoadBehavior()
            UpdateLabels()
        End If
        Me.btnCancel.Text = "Close"
        Me.lblNextExcel.Text = "Changes will occur next time you start Excel."

    End Sub


End Class
