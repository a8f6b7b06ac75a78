''' <summary>
''' Dialog that exposes two numeric up-down controls as integer properties for a number of periods
''' and a discount factor, lets the caller disable the save-choice checkbox, and points its help
''' provider at the help file on load.
''' </summary>
Public Class frmCLVAnalysis

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property DisableSavingChoice() As Boolean
        Set(ByVal value As Boolean)
            ' Inverted, so setting True disables the checkbox.
            Me.chk_SaveChoice.Enabled = Not value
        End Set
    End Property

    Public Property NoOfPeriods() As Integer
        Get
            Return Me.num_Periods.Value
        End Get
        Set(ByVal value As Integer)
            ' A value outside the control's Minimum–Maximum range throws rather than being
            ' clamped.
            Me.num_Periods.Value = value
        End Set
    End Property

    Public Property DiscountFactor() As Integer
        Get
            Return Me.num_DiscFactor.Value
        End Get
        Set(ByVal value As Integer)
            Me.num_DiscFactor.Value = value
        End Set
    End Property

    Private Sub frmCLVAnalysis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
