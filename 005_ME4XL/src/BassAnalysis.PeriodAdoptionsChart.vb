' Builds a clustered column chart of adoptions per period on its own new sheet and returns that
' sheet's name. It clears any series Excel placed on the new chart, adds a "Past Data" series only
' when past periods are available, and then always adds a "Model" series. Both series read their
' ranges from address strings held in class fields. It then sets the title, axis titles, plot-area
' fill and per-series colours. The chart is held as a late-bound Object, which relies on Option
' Strict Off.
Option Strict Off

Imports Microsoft.Office.Interop
Imports System.Diagnostics
Imports GeneralMatrix

Partial Public Class BassAnalysis

    '**********************************************************************************
    ' Create the graph of the model results and the actual results,
    ' depending on if there were any actual results, on their own sheet
    '**********************************************************************************
    Private Function AddAdoptionsperPeriod() As String
        Dim sGraphTitle As String
        Dim i As Integer
        Dim j As Integer
        Dim ch As Object

        ' Charts.Add creates the chart, and Location then moves it onto a new sheet whose name
        ' matches the string this function returns.
        ch = xlApp.Charts.Add
        ch.ChartType = Excel.XlChartType.xlColumnClustered
        ch.Location(Excel.XlChartLocation.xlLocationAsNewSheet, "Adoptions Per Period")

        sGraphTitle = "Adoptions Per Period"

        ' Deleting from the highest index down keeps the remaining indexes valid while items are
        ' removed.
        For i = CInt(ch.SeriesCollection.Count) To 1 Step -1
            ch.SeriesCollection(i).Delete()
        Next

        Trace.WriteLine("        Deleted old series")
        Trace.Flush()

        ' j becomes the model series' index: 2 when past data takes slot 1, otherwise 1.
        If _bPastPeriodsAvailable Then
            Trace.WriteLine("        Adding past data series")
            Trace.Flush()
            ch.SeriesCollection.NewSeries
            ' Name is set as a formula holding a quoted literal, and Values/XValues are "=" plus a
            ' range address, so the fields must hold valid sheet references.
            ch.SeriesCollection.Item(1).Name = "=""Past Data"""
            ch.SeriesCollection.Item(1).Values = "=" & _sAdoptionsPastDataRange
            ch.SeriesCollection.Item(1).XValues = "=" & _sPastPeriodsRange
            ch.SeriesCollection.Item(1).XValues = "=" & _sPastPeriodsRange

            j = 2
        Else
            j = 1
        End If

        Trace.WriteLine("        Adding model series")
        Trace.Flush()
        ch.SeriesCollection.NewSeries
        ch.SeriesCollection(j).Name = "=""Model"""
        ch.SeriesCollection(j).Values = "=" & _sAdoptionsModelDataRange
        ' The model series reuses the past-period range for its category labels, so both series
        ' share one x axis.
        ch.SeriesCollection.Item(j).XValues = "=" & _sPastPeriodsRange

        ' added version check and changed HasTitle -> SetElement for the title
        Trace.WriteLine("        Formatting chart, stage 1")
        Trace.Flush()
        With ch

            ' Older Excel versions set the title through HasTitle, while newer ones use
            ' SetElement, chosen by comparing the version number.
            If xlApp.Version < 12.0 Then
                .HasTitle = True
                .ChartTitle.Characters.Text = "Adoptions per Period"
            Else
                .SetElement(2)
                .ChartTitle.Text = "Adoptions per Period"
            End If

            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory,
                  Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Periods"
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue,
                  Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Adoptions per Period"
            .HasDataTable = False
        End With

        Trace.WriteLine("        Formatting chart, stage 2")
        Trace.Flush()

        With ch.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous
            .Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 2)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 15
            .Fill.BackColor.SchemeColor = 2
        End With

        ' Colour follows position: with past data, past is slot 1 and the model is slot 2. Without
        ' past data, the model takes slot 1's colour. Every series gets the same border.
        For i = 1 To CInt(ch.SeriesCollection.Count)

            Trace.WriteLine("        Formatting series " & i)
            Trace.Flush()
            With ch.SeriesCollection(i)

                Select Case i
                    Case 1
                        .Interior.ColorIndex = 41
                    Case 2
                        .Interior.ColorIndex = 45
                End Select

                .Border.ColorIndex = 57
                .Border.Weight = Excel.XlBorderWeight.xlThin
                .Border.LineStyle = Excel.XlLineStyle.xlContinuous
                .Shadow = False
            End With
        Next

        ' This string equals the sheet name given to Location, not the chart title text, which
        ' differs in case.
        Return sGraphTitle

    End Function 'AddAdoptionsperPeriod

End Class 'end of BassAnalysis class definition
