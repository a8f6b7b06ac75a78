''' <summary>
''' Exposes the number in the num_Segments control as an Integer Segments property that callers can
''' read or preset, and on load points the form's help provider at MExl.chm in the installed folder.
''' </summary>
Public Class frmCLVSimpleTemplate

    Public Property Segments() As Integer
        Get
            Return num_Segments.Value
        End Get
        Set(ByVal Value As Integer)
            num_Segments.Value = Value
        End Set
    End Property

    Private Sub frmCLVSimpleTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objInstallInfo As ME4XL.InstallInfo
        objInstallInfo = New InstallInfo
        HelpProvider4Me.HelpNamespace = objInstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
