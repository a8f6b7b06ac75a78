' Dialog that collects options for a Bass diffusion analysis and exposes them to callers as
' properties. The sensitivity check boxes work in two levels: each numeric input is enabled only
' while both the master vary box and its own box are checked. Toggling the generalized-model or
' past-data boxes rebuilds the instruction label. The generalized-model box also switches
' GroupBox1 on or off.
Option Explicit On 
Option Strict On

Imports MEXL

Public Class frmBASSAnalysis

#Region "Properties"

    ''' <summary>
    ''' Write-only, so callers can lock the save-choice box but never read it back; passing True
    ''' disables the box.
    ''' </summary>
    Public WriteOnly Property DisableSavingChoice() As Boolean
        Set(ByVal value As Boolean)
            chkSaveChoice.Enabled = Not value
        End Set
    End Property

    Public Property GeneralizedBASSModel() As Boolean
        Set(ByVal value As Boolean)
            chkGenBASSModel.Checked = value
        End Set
        Get
            Return chkGenBASSModel.Checked
        End Get
    End Property

    ''' <summary>
    ''' Setting False both unchecks and disables the box, so the user cannot then turn past data on;
    ''' setting True checks it and re-enables it.
    ''' </summary>
    Public Property PastData() As Boolean
        Set(ByVal value As Boolean)
            chkPastData.Checked = value
            chkPastData.Enabled = value
        End Set
        Get
            Return chkPastData.Checked
        End Get
    End Property

    Public ReadOnly Property ForecastPeriods() As Integer
        Get
            ' CInt rounds the Decimal value to the nearest integer, with halves going to the even
            ' neighbour, so 2.5 gives 2.
            Return CInt(numForecastPeriods.Value)
        End Get
    End Property

    Public ReadOnly Property VaryParameters() As Boolean
        Get
            Return chkVaryParameters.Checked
        End Get
    End Property

    ''' <summary>
    ''' Returns 0.0 whenever its own box is unchecked, so an unchecked box and an entered zero look
    ''' the same. It does not consult chkVaryParameters, so a box left checked still yields its
    ''' value after varying is turned off.
    ''' </summary>
    Public ReadOnly Property ParameterP() As Double
        Get
            If chkParameterP.Checked Then
                Return CDbl(numParameterP.Value)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property ParameterQ() As Double
        Get
            If chkParameterQ.Checked Then
                Return CDbl(numParameterQ.Value)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property MarketPortential() As Double
        Get
            If chkMarketPotential.Checked Then
                Return CDbl(numMarketPotential.Value)
            Else
                Return 0.0
            End If
        End Get
    End Property

#End Region

#Region "Sensitivity Analysis Check Changed Events"

    Private Sub chkVaryParameters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVaryParameters.CheckedChanged
        chkParameterP.Enabled = chkVaryParameters.Checked
        chkParameterQ.Enabled = chkVaryParameters.Checked
        chkMarketPotential.Enabled = chkVaryParameters.Checked

        ' Enabled only when both boxes are checked. For example, with vary on and P off,
        ' numParameterP stays disabled, and with vary off every input is disabled regardless of
        ' its own box.
        numParameterP.Enabled = CBool(IIf(chkVaryParameters.Checked, chkParameterP.Checked, False))
        numParameterQ.Enabled = CBool(IIf(chkVaryParameters.Checked, chkParameterQ.Checked, False))
        numMarketPotential.Enabled = CBool(IIf(chkVaryParameters.Checked, chkMarketPotential.Checked, False))
    End Sub

    ''' <summary>
    ''' Repeats the two-level rule so that toggling a single box alone keeps its input in step with
    ''' the master box.
    ''' </summary>
    Private Sub chkParameterP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkParameterP.CheckedChanged
        numParameterP.Enabled = CBool(IIf(chkVaryParameters.Checked, chkParameterP.Checked, False))
    End Sub

    Private Sub chkParameterQ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkParameterQ.CheckedChanged
        numParameterQ.Enabled = CBool(IIf(chkVaryParameters.Checked, chkParameterQ.Checked, False))
    End Sub

    Private Sub chkMarketPotential_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMarketPotential.CheckedChanged
        numMarketPotential.Enabled = CBool(IIf(chkVaryParameters.Checked, chkMarketPotential.Checked, False))
    End Sub

    ''' <summary>
    ''' Changes both the next-step text and whether GroupBox1 is usable.
    ''' </summary>
    Private Sub chkGenBASSModel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenBASSModel.CheckedChanged
        SetNextStepLabel()
        UpdateForecastNumber()
    End Sub

    Private Sub chkPastData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPastData.CheckedChanged
        SetNextStepLabel()
    End Sub

#End Region

#Region "Form Methods"

    Private Sub frmBASSAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize Help File
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub

    Private Sub SetNextStepLabel()
        Dim sLabel As String
        ' Phrases are appended in a fixed order. With both boxes checked the text ends "Scenarios,
        ' Past Data, and Future Relative Price/Advertising Levels". With only the generalized box
        ' checked it ends "Scenarios, and Future…".
        sLabel = "Next, you will be asked to select Cell Ranges for the Bass Parameters, Forecasting Scenarios"

        If chkPastData.Checked Then
            sLabel = sLabel & ", Past Data"
        End If

        If chkGenBASSModel.Checked Then
            sLabel = sLabel & ", and Future Relative Price/Advertising Levels"
        End If

        lblNextStep.Text = sLabel
    End Sub

    Private Sub UpdateForecastNumber()
        ' GroupBox1 is enabled exactly when the generalized model is off.
        If chkGenBASSModel.Checked Then
            GroupBox1.Enabled = False
        Else
            GroupBox1.Enabled = True
        End If
    End Sub

#End Region

End Class
