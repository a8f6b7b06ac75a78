' Builds two Excel chart sheets for the CLV analysis. One is a clustered column chart of lifetime
' value per segment and the other is a line chart of customer counts, both drawn from worksheet
' ranges held in the class's range fields. Each function adds a chart through the shared xlApp,
' binds it to a stored range and moves it to a new named sheet. It then sets the titles, axes and
' plot-area styling and returns the sheet name. The range fields must already refer to filled
' cells before either function runs.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports ME4XL.MEString
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

Partial Public Class CLVAnalysis

#Region "Inner Class Members"

	'============================================
	' Local declarations for Excel Application
	'============================================

#End Region

#Region "Add Charts to Workbook"
	'============================================================
	' Name:		AddChartLifetimeValue
	' Purpose: 	Adds column chart of lifetime value per segment
	' Returns:	Name of new chart sheet (String)
	'============================================================
	Private Function AddChartLifetimeValue() As String

		' These variables have no declared type, so with Option Strict Off every chart and series
		' member is resolved at run time.
		Dim sChartName As String, oXlsChartSheet, y, xlChart

        ' Each trace marker is flushed at once, so if an Excel call fails, the last marker in the
        ' log shows which step was reached.
        Trace.WriteLine("  ACLTV  0.0")
        Trace.Flush()

		' Create a Chart Sheet and add name to Charts collection'

        Trace.WriteLine("  Range 1" & Me._ChartRngSegments.AddressLocal)
        Trace.Flush()
        Trace.WriteLine("  Range 2" & Me._ChartRngCustLifetimeValues.AddressLocal)
        Trace.Flush()

        Trace.WriteLine("  ACLTV  1")
        Trace.Flush()
        oXlsChartSheet = xlApp.Charts.Add

        Trace.WriteLine("  ACLTV  2")
        Trace.Flush()
        oXlsChartSheet.ChartType = Excel.XlChartType.xlColumnClustered
        Trace.WriteLine("  ACLTV  3")
        Trace.Flush()

        ' With xlColumns, each column of the lifetime-value range becomes one series.
        oXlsChartSheet.SetSourceData(Me._ChartRngCustLifetimeValues, Excel.XlRowCol.xlColumns)

        'Decide which series (for labels)
        y = Nothing
        ' If the data produced no series, NewSeries creates one so the category labels below still
        ' have a series to attach to.
        If oXlsChartSheet.SeriesCollection.Count < 1 Then
            y = oXlsChartSheet.SeriesCollection.NewSeries
        Else
            ' SeriesCollection is 1-based, so index 1 is tried first, and index 0 is tried only
            ' when that lookup left y as Nothing.
            Try
                y = oXlsChartSheet.SeriesCollection(1)
            Catch exp As Exception
            End Try
            If IsNothing(y) Then
                Try
                    y = oXlsChartSheet.SeriesCollection(0)
                Catch exp As Exception
                End Try
            End If
        End If

        ' The segment range's address is taken relative and in R1C1 style, then prefixed with the
        ' 'CLV Analysis' sheet name to form the formula for the category labels.
        y.XValues = "='CLV Analysis'!" & _ChartRngSegments.Address(False, False, Excel.XlReferenceStyle.xlR1C1)

        Trace.WriteLine("  ACLTV  4")
        Trace.Flush()

		'Lifetime Value'
		sChartName = "Lifetime Value"

        ' Put chart on chart sheet'
        oXlsChartSheet.Location(Excel.XlChartLocation.xlLocationAsNewSheet, sChartName)

        Trace.WriteLine("  ACLTV  5")
        Trace.Flush()

		' xlChart refers to the same chart object as oXlsChartSheet and is cleared once the titles
		' and axes are set.
		xlChart = oXlsChartSheet
		xlChart.HasTitle = True
		xlChart.ChartTitle.Characters.Text = "Lifetime Value per Segment"
        xlChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = False
		xlChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
		xlChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Lifetime Value"
		xlChart.HasLegend = False
		xlChart.HasDataTable = False
		xlChart = Nothing
        Trace.WriteLine("  ACLTV  6")
        Trace.Flush()

		With oXlsChartSheet.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous
            ' The plot area gets a horizontal two-colour gradient with scheme colours 2 and 15,
            ' matching the Segments chart.
            .Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientHorizontal, 1)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 2
            .Fill.BackColor.SchemeColor = 15
        End With
        Trace.WriteLine("  ACLTV  7")
        Trace.WriteLine("  END ACLTV 0-7")
        Trace.Flush()

		Return sChartName
	End Function

    '============================================================
    ' Name:		AddChartSegments
    ' Purpose: 	Adds line chart of number of customers per segment
    ' Returns:	Name of new chart sheet (String)
    '============================================================
    Private Function AddChartSegments() As String

        Dim sChartName As String, xlChartSheet, xlSeries As Object, i As Integer

        ' Create a Chart Sheet '
        xlChartSheet = xlApp.Charts.Add

        xlChartSheet.ChartType = Excel.XlChartType.xlLine
        ' With xlRows, each row of the customer-count range becomes one line, so the legend has
        ' one entry per row.
        xlChartSheet.SetSourceData(Me._ChartRngNoOfCustPerSeg, Excel.XlRowCol.xlRows)

        ' A chart name 
        sChartName = "Segments"

        ' Put chart on chart sheet '
        xlChartSheet.Location(Excel.XlChartLocation.xlLocationAsNewSheet, sChartName)

		xlChartSheet.HasTitle = True
		xlChartSheet.ChartTitle.Characters.Text = "Number of Customers per Segment"
        xlChartSheet.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
        xlChartSheet.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Period"
		xlChartSheet.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = False
		xlChartSheet.HasDataTable = False

        With xlChartSheet.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous
            .Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientHorizontal, 1)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 2
            .Fill.BackColor.SchemeColor = 15
        End With

        ' Legend entries are 1-based. Only the first three get a distinct border colour, and every
        ' entry gets the thick, smooth, marker-free styling.
        For i = 1 To xlChartSheet.Legend.LegendEntries.Count
            With xlChartSheet.Legend.LegendEntries(i).LegendKey
                Select Case i
                Case 1
                    .Border.ColorIndex = 5
                Case 2
                    .Border.ColorIndex = 7
                Case 3
                    .Border.ColorIndex = 6
                End Select
                .Border.Weight = Excel.XlBorderWeight.xlThick
                .Border.LineStyle = Excel.XlLineStyle.xlContinuous
                ' Markers are hidden, so each series shows only its smoothed line.
                .MarkerBackgroundColorIndex = Excel.Constants.xlNone
                .MarkerForegroundColorIndex = Excel.Constants.xlNone
                .MarkerStyle = Excel.Constants.xlNone
                .Smooth = True
                .MarkerSize = 3
                .Shadow = False
            End With
        Next
        ' Selecting the chart area leaves the whole chart selected rather than the last legend key
        ' that was formatted.
        xlChartSheet.ChartArea.Select()

        Return sChartName
    End Function

#End Region

End Class
