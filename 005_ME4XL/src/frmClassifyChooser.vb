''' <summary>
''' Lists the open workbooks (filled by Cluster.GetClassificationWB); the selected one holds the data
''' to classify.
''' </summary>
Public Class frmClassifyChooser
    Public xlApp As Microsoft.Office.Interop.Excel.Application

    Private Sub lstWorkbooks_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstWorkbooks.DoubleClick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
