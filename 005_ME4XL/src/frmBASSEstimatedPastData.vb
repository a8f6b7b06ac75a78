''' <summary>
''' Form whose two Boolean properties read and write the checked state of two check boxes directly,
''' so callers can set or read the options through the properties; on load it points the help
''' provider at MExl.chm appended to InstallInfo.GetPath(False).
''' </summary>
Public Class frmBASSEstimatedPastData

#Region "Form Properties"

    Public Property BASSModel() As Boolean
        Get
            Return Me.chkGeneralizedBassModel.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkGeneralizedBassModel.Checked = value
        End Set
    End Property

    Public Property DiagnosticWorkbook() As Boolean
        Get
            Return Me.chkDignosticWb.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkDignosticWb.Checked = value
        End Set
    End Property

#End Region


#Region "Form Loading"
    Private Sub frmBASSEstimatedPastData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"

    End Sub

#End Region

End Class
