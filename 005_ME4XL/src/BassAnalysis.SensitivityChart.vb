' Builds a new chart sheet that plots one sensitivity scenario as smooth XY scatter curves, one
' series per row of a stored range table, plus an optional past-data series. It then adds titles
' and styles the plot area and series. The file also declares a preferences holder whose settings
' are all strings, and an enum of BASS work kinds.
#Region " Imports "

Option Explicit On 
Option Infer Off 
Imports System
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
#End Region

Partial Public Class BassAnalysis
#Region " Constants "
    ''' <summary>
    ''' Index is zero-based, while the sheet name is one-based. For example, Index 0 creates and
    ''' returns "Sensitivity(1)". The same Index selects both the range table and the scenario name
    ''' cell.
    ''' </summary>
    Private Function AddSensitivityChart(ByVal Index As Integer) As String

        '******************************************************************
        'Purpose: Add chart to show sensitivity analysis results (ONLY TO 
        '   BASS Templates)
        'Inputs: index of the sensitivity scenario
        'Returns: name of the chart
        'Calls: GetRangeFromAddress
        '******************************************************************

        Dim ChartName As String
        Dim i As Integer
        ' Each row holds one series: column 0 is the series name, column 1 the X values and column
        ' 2 the Y values.
        Dim vDimensions(,) As String = CType(_SensitivityChartRngs(Index), String(,))
        Dim sFleName As String
        Dim StdChart As Object = xlApp.Charts.Add

        With StdChart
            .ChartType = Excel.XlChartType.xlXYScatterSmooth
            ChartName = "Sensitivity(" & Index + 1 & ")"
            .Location(Excel.XlChartLocation.xlLocationAsNewSheet, ChartName)
        End With
        ' Series are deleted from the highest index down, because deleting one shifts the indices
        ' of later series. A failed delete is traced and skipped, so chart building still
        ' continues.
        For i = StdChart.SeriesCollection.Count To 1 Step -1
            Try
                StdChart.SeriesCollection(i).Delete()
            Catch
                Trace.WriteLine("Failed to delete series " & i & " in Sensitivity(" & Index + 1)
                Trace.Flush()
            End Try
        Next

        With StdChart
            For i = 0 To vDimensions.GetUpperBound(0)
                .SeriesCollection.NewSeries()
                .SeriesCollection(i + 1).Name = vDimensions(i, 0)
                .SeriesCollection(i + 1).XValues = vDimensions(i, 1)
                .SeriesCollection(i + 1).Values = vDimensions(i, 2)
            Next i
            ' Once the loop ends, i is one past the last row, so i + 1 is the index of the series
            ' just added. With three scenario rows, i is 3 and the past data becomes series 4.
            If _bPastPeriodsAvailable Then 'Past Period Data
                .SeriesCollection.NewSeries()
                .SeriesCollection(i + 1).Name = _PastDataRng(0)
                .SeriesCollection(i + 1).XValues = _PastDataRng(1)
                .SeriesCollection(i + 1).Values = _PastDataRng(2)
            End If

            ' The scenario name reference is stored in R1C1 form and converted to an absolute A1
            ' address. Everything up to "]" (the workbook part) is cut off, and quotes and "=" are
            ' stripped. The remaining address is read from the analysis workbook, and its cell
            ' value becomes the title.
            sFleName = _RngEachScenarioName(Index)
            sFleName = xlApp.ConvertFormula(sFleName, _
                Excel.XlReferenceStyle.xlR1C1, Excel.XlReferenceStyle.xlA1, Excel.XlReferenceType.xlAbsolute)
            sFleName = sFleName.Substring(sFleName.IndexOf("]") + 1)

            .HasTitle = True
            .ChartTitle.Characters.Text = "Sensitivity Analysis (" _
            & GetRangeFromAddress(_wbAnalysis, sFleName.Replace("'", "").Replace("=", "")).Value & ")"

            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle().Characters.Text = "Periods"
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Cumulated Adoptions"

        End With

        With StdChart.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous
            .Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 15
            .Fill.BackColor.SchemeColor = 2
        End With

        ' Only the scenario curves get thick automatic-colour lines with no markers; the past-data
        ' series is styled separately below.
        For i = 0 To vDimensions.GetUpperBound(0)
            With StdChart.SeriesCollection(i + 1)
                .Border.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                .Border.Weight = Excel.XlBorderWeight.xlThick
                .Border.LineStyle = Excel.XlLineStyle.xlContinuous
                .MarkerBackgroundColorIndex = Excel.Constants.xlAutomatic
                .MarkerForegroundColorIndex = Excel.Constants.xlAutomatic
                .MarkerStyle = Excel.Constants.xlNone
                .Smooth = True
                .MarkerSize = 5
                .Shadow = False
            End With

        Next

        'Change Past Data Series
        If _bPastPeriodsAvailable Then 'Past Period Data
            ' i again ends one past the last scenario row, so this addresses the past-data series.
            ' It is drawn as large circle markers, and setting its border line style to none hides
            ' the connecting line.
            With StdChart.SeriesCollection(i + 1)
                .Border.Weight = Excel.XlBorderWeight.xlThin
                .Border.LineStyle = Excel.Constants.xlNone
                .MarkerBackgroundColorIndex = 46
                .MarkerForegroundColorIndex = 9
                .MarkerStyle = Excel.Constants.xlCircle
                .Smooth = True
                .MarkerSize = 9
                .Shadow = False
            End With
        End If
        Return ChartName

    End Function
#End Region

#Region "Types"
    ''' <summary>
    ''' Every setting is kept as a string. Flag-like fields default to "1" or "0", and all others
    ''' default to empty.
    ''' </summary>
    Public Class BASSPreferences
        Public GeneralizedBassModel As String = CStr(1)
        Public BASSParametersRange As String = String.Empty
        Public NumOfForecastingScenario As String = String.Empty
        Public ForecastingScenarioCellRange As String = String.Empty
        Public PastData As String = CStr(0)
        Public NumOfPastPeriods As String = CStr(0)
        Public BASSPastDataRange As String = String.Empty
        Public SensitivityAnalysis As String = String.Empty
        Public ParameterP As String = String.Empty
        Public ParameterPValue As String = String.Empty
        Public ParameterQ As String = String.Empty
        Public ParameterQValue As String = String.Empty
        Public MarketPotetial As String = String.Empty
        Public MarketPotetialValue As String = String.Empty
        Public PriceOrAdvertisingLevelsRange As String = String.Empty
    End Class

    ''' <summary>
    ''' None is listed first, so an unset enBASS value equals None.
    ''' </summary>
    Private Enum enBASS
        None
        SimpleTemplate
        Analogy
        EstimatePastData
        Analysis
    End Enum
#End Region

End Class
