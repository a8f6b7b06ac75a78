' Builds a cumulative-variance line chart on its own chart sheet, and offers a helper that writes
' a value plus font, protection and alignment settings to a cell range in one call. Both work only
' through late-bound Excel objects passed in.
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

Partial Public Class Positioning

    Public Sub CreateCumulativeVar(ByRef varchart As Object, ByRef range As Object)

        varchart.ChartType = Excel.XlChartType.xlLineMarkers
        ' xlRows makes each row of the range its own series, so the per-dimension values must run
        ' across columns.
        varchart.SetSourceData(range, Excel.XlRowCol.xlRows)
        ' The chart is moved to a new sheet before it is named, so the name applies to that sheet.
        varchart.Location(Excel.XlChartLocation.xlLocationAsNewSheet)
        varchart.Name = "CumulVar"
        With varchart
            .PlotArea.Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientHorizontal, 1)
            .PlotArea.Fill.Visible = Office.MsoTriState.msoTrue
            .PlotArea.Fill.ForeColor.SchemeColor = 2
            .PlotArea.Fill.BackColor.SchemeColor = 48
            .HasTitle = True
            .ChartTitle.Characters.Text() = "Cumulative Variance Explained"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text() = "Dimensions"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).CategoryType = Excel.XlCategoryType.xlAutomaticScale
        End With
        varchart.HasLegend = False
        With varchart.Axes(Excel.XlAxisType.xlValue)
            ' The fixed 0 to 1 scale expects fractions: 0.85 shows as 85% under the format below,
            ' and values above 1 fall outside the plot.
            .MinimumScale = 0
            .MaximumScale = 1
            .MinorUnitIsAuto = True
            .MajorUnitIsAuto = True
            .Crosses = Excel.XlAxisCrosses.xlAxisCrossesAutomatic
            .ScaleType = Excel.XlScaleType.xlScaleLinear
            .DisplayUnit = 0
            .TickLabels.Numberformat = "0%"
        End With

    End Sub

    Public Sub SetCell(ByVal rng As Object, ByVal value As String, _
                       Optional ByVal size As Integer = 10, Optional ByVal bold As Boolean = False, _
                       Optional ByVal italic As Boolean = False, Optional ByVal colorIndex As Integer = 0, _
                       Optional ByVal locked As Boolean = False, Optional ByVal wrapText As Boolean = False, _
                       Optional ByVal HorAlign As Object = 1, Optional ByVal VerAlign As Object = -4108)

        With rng
            ' Every setting is applied on each call, so the defaults overwrite any formatting the
            ' range already has.
            .Value = value
            .Font.Size = size
            .Font.Bold = bold
            .Font.Italic = italic
            .Font.ColorIndex = colorIndex
            ' Locked only matters once the sheet is protected, and calls that omit it unlock the
            ' range.
            .Locked = locked
            .WrapText = wrapText
            .HorizontalAlignment = HorAlign
            .VerticalAlignment = VerAlign
        End With

    End Sub

End Class
