Option Strict Off

Public Class frmReAllocTemplateMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Starts False, but InitializeComponent checks rd_Yes, raising CheckedChanged, so a new form
    ''' reports True.
    ''' </summary>
    Public bInteractiveAssistant As Boolean = False
    Private Sub rd_Yes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rd_Yes.CheckedChanged
        bInteractiveAssistant = True
    End Sub

    Private Sub rd_No_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rd_No.CheckedChanged
        bInteractiveAssistant = False
    End Sub

    Private Sub frmReAllocTemplateMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objInstallInfo As ME4XL.InstallInfo
        objInstallInfo = New InstallInfo
        ' The designer sets only the help topic; the help file itself is attached at load.
        HelpProvider4Me.HelpNamespace = objInstallInfo.GetPath(False) & "MExl.chm"
    End Sub

End Class
