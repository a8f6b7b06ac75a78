Imports Microsoft.Office.Interop


Partial Public Class BassAnalysis

#Region "add charts"



    ''' <summary>
    ''' Builds the scenario comparison chart on a new chart sheet and returns that sheet's name,
    ''' "Scenarios".
    ''' </summary>
    Private Function AddScenarioChart() As String

        Dim strSheet As String
        Dim i, iSeries, iCountSeries, iEndOfDeletes As Integer
        Dim cht As Object


        ' The new chart can arrive with series Excel created itself, so the deletes below trim the
        ' collection back to the series added here.
        cht = xlApp.Charts.Add()
        cht.ChartType = Excel.XlChartType.xlXYScatter

        'we are delivering less irrelevant info.  if past data is available, we only give actuals, no fit for past data, so the series collection is different
        iSeries = 1
        If _bPastPeriodsAvailable Then
            cht.SeriesCollection.NewSeries()
            cht.SeriesCollection(iSeries).Name = _PastDataRng(0)
            cht.SeriesCollection(iSeries).Values = _PastDataRng(2)
            cht.SeriesCollection(iSeries).XValues = _PastDataRng(1)
            iSeries += 1

            'when past data is available, keep only the first series and get rid of the others
            If (cht.SeriesCollection.Count > 1) Then
                ' Deleting from the highest index down keeps the lower indexes valid while the
                ' collection shrinks; with one series the loop does not run.
                For iCountSeries = cht.SeriesCollection.Count To 2 Step -1
                    cht.SeriesCollection(iCountSeries).Delete()
                Next
            End If
        End If

        'now add in series that already exist in the workbook
        For i = 0 To _RngEachScenarioName.Length - 1

            cht.SeriesCollection.NewSeries()

            ' With past data, series 1 holds actuals, so scenario i sits at i + 2; otherwise at i
            ' + 1.
            cht.SeriesCollection(i + iSeries).Name = _RngEachScenarioName(i)
            cht.SeriesCollection(i + iSeries).Values = _RngEachScenario(i)
            cht.SeriesCollection(i + iSeries).XValues = _RngEachScenarioPeriods
            cht.SeriesCollection(i + iSeries).Border.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic

            'when past data is available, we should get rid of the first two series, which were produced straight from conversion on the scenarion generating sheet
            If (i = 0) Then
                If _bPastPeriodsAvailable Then
                    'only count the first series we created by hand
                    For iCountSeries = cht.SeriesCollection.Count To 3 Step -1
                        cht.SeriesCollection(iCountSeries).Delete()
                    Next
                Else
                    'count the first series created from the scenarios sheet
                    For iCountSeries = cht.SeriesCollection.Count To 2 Step -1
                        cht.SeriesCollection(iCountSeries).Delete()
                    Next
                End If
            End If
        Next


        'eliminate all data for past periods pulled from scenarios sheet, given past perods are calculated by sales forecasting,
        'but limit to first one after past data has already been accounted for for past data

        'special case
        'When Tst_Bass_Scenarios_6_Empty is run, past periods are not attached to the last two cases.  but the above conditional compare is return Nothing for these two cases, 
        'even though they are valid series objected.
        cht.SeriesCollection.NewSeries()


        ' Keep scenarios, optional past series and the series just added. E.g. 3 scenarios with
        ' past data keeps 5 and deletes from Count down to 6; without past data it keeps 4.
        If _bPastPeriodsAvailable Then
            For iCountSeries = cht.SeriesCollection.Count To _RngEachScenarioName.Length + 3 Step -1
                cht.SeriesCollection(iCountSeries).Delete()
            Next
        Else
            For iCountSeries = cht.SeriesCollection.Count To _RngEachScenarioName.Length + 2 Step -1
                cht.SeriesCollection(iCountSeries).Delete()
            Next
        End If

        'last point to handle:  total market.  calculations formatted in forecasting sheet start at row 7
        i = _RngEachScenarioName.Length + 1
        ' The market potential series is the last one kept: 3 scenarios give index 4, or 5 with
        ' past data.
        If (_bPastPeriodsAvailable) Then
            i += 1
        End If

        cht.SeriesCollection(i).Name = "Market Potential"
        ' R1C1 bracket offsets: column i + 1, rows 7 to 7 + _iForecastPeriods, e.g. i = 5 and 10
        ' periods give R[7]C[6]:R[17]C[6].
        cht.SeriesCollection(i).Values = "='Bass Forecasting'!R[7]C[" & i + 1 & _
                "]:R[" & (7 + _iForecastPeriods) & "]C[" & i + 1 & "]"
        cht.SeriesCollection(i).XValues = _RngEachScenarioPeriods
        cht.SeriesCollection(i).Border.ColorIndex = 38


        'Finished generating data series
        'Begin persistent formatting for series
        strSheet = "Scenarios"
        cht.Location(Excel.XlChartLocation.xlLocationAsNewSheet, strSheet)

        With cht
            .HasTitle = True
            .ChartTitle.Characters.Text = "Forecasting Scenarios"

            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Periods"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MaximumScaleIsAuto = True

            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Cumulated Adoptions"

        End With


        With cht.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous
            .Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 15
            .Fill.BackColor.SchemeColor = 2
        End With

        ' Scenario formatting starts after the past-data series when there is one.
        iSeries = 1
        If (_bPastPeriodsAvailable) Then
            With cht.SeriesCollection(1)
                .Border.Weight = Excel.XlBorderWeight.xlHairline
                .Border.LineStyle = Excel.Constants.xlNone
                .MarkerBackgroundColorIndex = 46
                .MarkerForegroundColorIndex = 9
                .MarkerStyle = Excel.Constants.xlCircle
                .Smooth = False
                .MarkerSize = 9
                .Shadow = False
            End With
            iSeries += 1
        End If

        iEndOfDeletes = cht.SeriesCollection.Count

        'last bit of formatting
        'set trend for data associated with period forecasted

        For i = iSeries To iEndOfDeletes
            With cht.SeriesCollection(i)
                ' Only the last series, market potential, gets a thin line; every scenario gets a
                ' thick one.
                If (i < cht.SeriesCollection.Count) Then
                    .Border.Weight = Excel.XlBorderWeight.xlThick
                    .Border.LineStyle = Excel.XlLineStyle.xlContinuous
                Else
                    .Border.Weight = Excel.XlBorderWeight.xlThin
                    Try
                    Catch ex As Exception
                        Trace.WriteLine("Bass:  Failed to set Dot style for market share")
                        Trace.Flush()
                    End Try
                End If
                ' Markers are removed from every series except the past-data series.
                .MarkerBackgroundColorIndex = Excel.Constants.xlNone
                .MarkerForegroundColorIndex = Excel.Constants.xlNone
                .MarkerStyle = Excel.Constants.xlNone
                .Smooth = True
                .MarkerSize = 9
                .Shadow = False
            End With
        Next

        Try
            ' A failed selection does not stop the sheet name being returned.
            cht.ChartArea.Select()
        Catch ex As Exception
        End Try


        Return strSheet

    End Function
#End Region


    End Class
