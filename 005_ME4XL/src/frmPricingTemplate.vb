''' <summary>
''' Form that reports three integer counts, taken live from its numeric input controls, and on load
''' points its help provider at a compiled help file beside the install location.
''' </summary>
Public Class frmPricingTemplate

    Public Property optionLevels() As Integer
        Get
            Return numOptions.Value
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public Property priceLevels() As Integer
        Get
            Return numPrices.Value
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public Property respondents() As Integer
        Get
            Return numRespondents.Value
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmPricingTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The folder from InstallInfo.GetPath(False) is joined to the file name with no separator,
        ' so that path must already end with one.
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
