''' <summary>
''' Form that, on load, points its help provider at the help file under the install path.
''' </summary>
Public Class frmAskGenDataColl

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Set before MyBase.OnLoad raises Load, so Load handlers already see the help file.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub


End Class
