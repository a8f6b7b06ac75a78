''' <summary>
''' Base form that points its help provider at the installed help file when it loads.
''' </summary>
Public Class frmGESimpleTemplate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        ' The help path is set first, so Load event handlers already see it.
        MyBase.OnLoad(e)

    End Sub


End Class
