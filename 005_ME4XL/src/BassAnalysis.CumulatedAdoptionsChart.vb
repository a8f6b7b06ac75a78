' Builds a line chart on its own sheet that compares past cumulated adoptions with the model's
' cumulated adoptions over the past periods. The only method reads worksheet range addresses from
' the class fields _sCumulatedAdoptionsPastDataRange, _sCumulatedAdoptionsModelDataRange and
' _sPastPeriodsRange, so those fields must hold valid addresses before it runs. It also relies on
' the shared xlApp instance. Control runs straight through: create and place the chart, replace
' its series, add titles, then style the plot area and legend keys.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports stdole
Imports Microsoft.Office.Core
Imports System.Array
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

#End Region

Partial Public Class BassAnalysis

#Region "Cumulated Adoptions"

    ''' <summary>
    ''' Returns the name of the sheet the chart was placed on, which is the same name passed to
    ''' Location. The chart is late bound through Object, so member names are checked only at run
    ''' time.
    ''' </summary>
    Private Function CumulatedAdoptions() As String
        Dim i As Integer
        Dim xlChart As Object
        xlChart = xlApp.Charts.Add
        xlChart.ChartType = excel.XlChartType.xlLineMarkers
        xlChart.Location(excel.XlChartLocation.xlLocationAsNewSheet, "Cumulated Adoptions")
        CumulatedAdoptions = "Cumulated Adoptions"
        'Delete all series.
        For i = xlChart.SeriesCollection.Count To 1 Step -1
            xlChart.SeriesCollection(i).Delete()
        Next
        'Create new series.
        xlChart.SeriesCollection.NewSeries()
        xlChart.SeriesCollection.Item(1).Name = "=""Past Data"""
        ' Prefixing "=" turns the stored address into a reference formula. Both series use the
        ' same period range as x values, so their points line up period by period.
        xlChart.SeriesCollection.Item(1).Values = "=" & _sCumulatedAdoptionsPastDataRange
        xlChart.SeriesCollection.Item(1).XValues = "=" & _sPastPeriodsRange


        'Create new series.
        xlChart.SeriesCollection.NewSeries()
        xlChart.SeriesCollection.Item(2).Name = "=""Model"""
        xlChart.SeriesCollection.Item(2).Values = "=" & _sCumulatedAdoptionsModelDataRange
        xlChart.SeriesCollection.Item(2).XValues = "=" & _sPastPeriodsRange

        'Add titles.
        With xlChart
            'Add chart title.
            .HasTitle = True
            .ChartTitle.Characters.Text = "Cumulated Adoptions"

            'Add x axis title.
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, _
                Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, _
                Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Periods"

            'Add y axis title.
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, _
                Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, _
                Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Cumulated Adoptions"


            'Remove data table.
            .HasDataTable = False
        End With


        'Format plot area.
        With xlChart.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = excel.XlBorderWeight.xlThin
            .Border.LineStyle = excel.XlLineStyle.xlContinuous
            ' The gradient is applied first, and the scheme colors set after it then choose its
            ' two colors.
            .Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 15
            .Fill.BackColor.SchemeColor = 2
        End With


        'Format legend keys.
        For i = 1 To xlChart.Legend.LegendEntries.Count
            With xlChart.Legend.LegendEntries(i).LegendKey
                ' Legend entries follow series order, so case 1 styles the past data as circle
                ' markers with no connecting line, and case 2 styles the model as a thick smoothed
                ' line without markers.
                Select Case i
                    Case 1
                        .Border.Weight = excel.XlBorderWeight.xlThin
                        .Border.LineStyle = excel.XlLineStyle.xlLineStyleNone
                        .MarkerBackgroundColorIndex = 46
                        .MarkerForegroundColorIndex = 9
                        .MarkerStyle = excel.Constants.xlCircle
                        .Smooth = False
                        .MarkerSize = 9
                        .Shadow = False
                    Case 2
                        .Border.ColorIndex = 11
                        .Border.Weight = excel.XlBorderWeight.xlThick
                        .Border.LineStyle = excel.XlLineStyle.xlContinuous
                        .MarkerBackgroundColorIndex = excel.Constants.xlAutomatic
                        .MarkerForegroundColorIndex = excel.Constants.xlAutomatic
                        .MarkerStyle = excel.Constants.xlNone
                        .Smooth = True
                        .MarkerSize = 9
                        .Shadow = False
                End Select
            End With

        Next i
    End Function


#End Region


End Class
