' Dialog that collects the settings for a forecast template: two coefficients, forecast periods,
' forecast scenarios and past periods. Two check boxes each gate a group of numeric inputs. Their
' CheckedChanged handlers enable or disable those inputs. The read-only properties report the
' input values only while the matching box is checked, and report zero otherwise. The ValueChanged
' handlers sort each coefficient into one of five bands and show that band in the input's label.
Option Strict On

Public Class frmBASSSimpleTemplate
    Inherits System.Windows.Forms.Form

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Returns 0.0 while chkGenBassModel is unchecked, even if the disabled input still holds a
    ''' non-zero value, so callers need not check BassModelAvailable first.
    ''' </summary>
    Public ReadOnly Property AdvertisingCoefficient() As Double
        Get
            If Me.chkGenBassModel.Checked Then
                Return CType(Me.num_AdvCoeff.Value, Double)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property PriceCoefficient() As Double
        Get
            If Me.chkGenBassModel.Checked Then
                Return CType(Me.num_PriceCoeff.Value, Double)
            Else
                Return 0.0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Converting the Decimal value to Integer rounds it rather than truncating it, so the result
    ''' only matches the input when the input allows no decimals.
    ''' </summary>
    Public ReadOnly Property ForecastPeriods() As Integer
        Get
            If Me.chkGenBassModel.Checked Then
                Return CType(Me.num_ForecastPeriods.Value, Integer)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' This count ignores both check boxes and always returns the input's value.
    ''' </summary>
    Public ReadOnly Property ForecastScenarios() As Integer
        Get
            Return CType(Me.num_ForecastScenarios.Value, Integer)
        End Get
    End Property

    ''' <summary>
    ''' Returns zero while chkPastPeriods is unchecked, like the coefficient properties.
    ''' </summary>
    Public ReadOnly Property PastPeriods() As Integer
        Get
            If Me.chkPastPeriods.Checked Then
                Return CType(Me.num_PastPeriods.Value, Integer)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property BassModelAvailable() As Boolean
        Get
            Return Me.chkGenBassModel.Checked
        End Get
    End Property

    Public ReadOnly Property PastPeriodsAvaliable() As Boolean
        Get
            Return Me.chkPastPeriods.Checked
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Keeps the three inputs enabled only while the box is checked; this only changes what the
    ''' user can edit, and the properties gate the values themselves.
    ''' </summary>
    Private Sub chkGenBassModel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenBassModel.CheckedChanged
        Me.num_AdvCoeff.Enabled = Me.chkGenBassModel.Checked
        Me.num_PriceCoeff.Enabled = Me.chkGenBassModel.Checked
        Me.num_ForecastPeriods.Enabled = Me.chkGenBassModel.Checked
    End Sub

    Private Sub chkPastPeriods_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPastPeriods.CheckedChanged
        Me.num_PastPeriods.Enabled = Me.chkPastPeriods.Checked
    End Sub

    Private Sub num_AdvCoeff_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_AdvCoeff.ValueChanged
        Dim strAdvCoeff As String = ""
        ' Bands are 0.175 wide starting at 0.387. For example, 0.6 fails the first two tests,
        ' lands in [0.562, 0.737) and is rated "medium". The ranges cover every value, so the
        ' label always gets a band name.
        If CType(Me.num_AdvCoeff.Value, Double) < 0.387 Then
            strAdvCoeff = "very low"
        ElseIf CType(Me.num_AdvCoeff.Value, Double) >= 0.387 And CType(Me.num_AdvCoeff.Value, Double) < 0.562 Then
            strAdvCoeff = "low"
        ElseIf CType(Me.num_AdvCoeff.Value, Double) >= 0.562 And CType(Me.num_AdvCoeff.Value, Double) < 0.737 Then
            strAdvCoeff = "medium"
        ElseIf CType(Me.num_AdvCoeff.Value, Double) >= 0.737 And CType(Me.num_AdvCoeff.Value, Double) < 0.912 Then
            strAdvCoeff = "high"
        ElseIf CType(Me.num_AdvCoeff.Value, Double) >= 0.912 Then
            strAdvCoeff = "very high"
        End If
        Me.lblAdvCoeff.Text = "Advertising Coefficient (" & strAdvCoeff & ")"
    End Sub

    Private Sub num_PriceCoeff_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num_PriceCoeff.ValueChanged
        Dim strPriceCoeff As String = ""
        ' Bands are 0.25 wide starting at 1.125. For example, 1.7 lands in [1.625, 1.875) and is
        ' rated "high".
        If CType(Me.num_PriceCoeff.Value, Double) < 1.125 Then
            strPriceCoeff = "very low"
        ElseIf CType(Me.num_PriceCoeff.Value, Double) >= 1.125 And CType(Me.num_PriceCoeff.Value, Double) < 1.375 Then
            strPriceCoeff = "low"
        ElseIf CType(Me.num_PriceCoeff.Value, Double) >= 1.375 And CType(Me.num_PriceCoeff.Value, Double) < 1.625 Then
            strPriceCoeff = "medium"
        ElseIf CType(Me.num_PriceCoeff.Value, Double) >= 1.625 And CType(Me.num_PriceCoeff.Value, Double) < 1.875 Then
            strPriceCoeff = "high"
        ElseIf CType(Me.num_PriceCoeff.Value, Double) >= 1.875 Then
            strPriceCoeff = "very high"
        End If
        Me.lblPriceCoeff.Text = "Price Coefficient (" & strPriceCoeff & ")"
    End Sub

    ''' <summary>
    ''' The file name is appended directly to the text returned by InstallInfo.GetPath(False), with
    ''' no separator added.
    ''' </summary>
    Private Sub frmBASSSimpleTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set helpfile
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
