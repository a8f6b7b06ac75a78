''' <summary>
''' Run Classification's first dialog: whether the data to classify hold respondents' ids in their
''' first column, and whether the chosen ranges are saved in the current workbook.
''' </summary>
Public Class frmClassify

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub

End Class
