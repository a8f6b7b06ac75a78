''' <summary>
''' Picks a save path: the text box value seeds the save dialog, and only an OK result writes the
''' chosen name back.
''' </summary>
Public Class frmLicenseSaveAs

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Me.dlgSaveFile.FileName = Me.txtSavePath.Text
        Dim rslt As DialogResult = Me.dlgSaveFile.ShowDialog(Me)
        If rslt = Windows.Forms.DialogResult.OK Then
            Me.txtSavePath.Text = Me.dlgSaveFile.FileName
        End If

    End Sub
End Class
