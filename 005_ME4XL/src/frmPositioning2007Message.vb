''' <summary>
''' One-time note shown on the first shift-click on a positioning map in Excel 2007, where a chart
''' sheet no longer resizes with its window, so clicks are read correctly only in a maximized window.
''' </summary>
Public Class frmPositioning2007Message

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
