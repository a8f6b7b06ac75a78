Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Class Positioning

    ''' <summary>
    ''' Adds a map of the "Positioning Chart Data" sheet as a new chart sheet for each of the first
    ''' iterations dimension pairs (1 = dimensions 1 and 2, 2 = 1 and 3, 3 = 2 and 3). Series 1 is the
    ''' preference series, series 2 to ns + 1 the brands, then the attributes, and the market series
    ''' last, as the chart handlers expect. The chart's events go to connect's poscharts_ handlers.
    ''' </summary>
    Public Sub AddNewChart(ByRef applicationObject As Object, ByRef connect As Connect, ByVal iterations As Integer, _
                           ByVal attributes As Boolean, ByVal preferences As Boolean)
        Dim wks As Object = applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data")
        Dim ns As Integer = wks.Cells(6, 7).Value
        Dim np As Integer = wks.Cells(6, 8).Value
        Dim nrw As Integer = wks.Cells(6, 10).Value
        Dim varchart As Excel.Chart
        Dim thisIter, k As Integer

        For thisIter = 1 To iterations
            Trace.WriteLine("P_ANC00100:  Adding map " & thisIter & " of " & iterations)
            Trace.Flush()
            varchart = applicationObject.ActiveWorkbook.Charts.Add(After:=applicationObject.ActiveWorkbook.Sheets(applicationObject.ActiveWorkbook.Sheets.Count))
            varchart.ChartType = Excel.XlChartType.xlXYScatter
            varchart.SeriesCollection.NewSeries()
            AddBrandSeries_MDPREM(varchart, thisIter, ns, prefConst)
            If attributes And np > 0 Then
                For k = 1 To np
                    varchart.SeriesCollection.NewSeries()
                Next
                AddAttributeSeries_MDPREM(varchart, thisIter, np, ns, prefConst)
            End If
            If nrw > 0 Then
                AddMarketSeries(varchart, thisIter, iterations)
            End If
            ' Without preference rows this removes series 1; with them but not shown, series 1 stays
            ' empty so that the brands keep their series numbers.
            If preferences Or nrw < 1 Then
                AddBatchPref_BOTH(varchart, applicationObject, thisIter, ns, np, nrw)
            End If
            Chart_Format(varchart)
            If nrw > 0 Then
                AddMktText(varchart)
            End If
            AddHelpText(varchart)
            AddHandler varchart.ActivateEvent, AddressOf connect.poscharts_Activate
            AddHandler varchart.Deactivate, AddressOf connect.poscharts_Deactivate
            AddHandler varchart.Resize, AddressOf connect.poscharts_Resize
            AddHandler varchart.MouseDown, AddressOf connect.poscharts_MouseDown
            ReDim Preserve connect.poschartArray(connect.poschartArray.Length)
            connect.poschartArray(connect.poschartArray.Length - 1) = varchart
        Next
    End Sub

End Class
