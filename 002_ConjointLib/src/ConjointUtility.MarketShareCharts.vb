' Builds chart sheets that compare market shares across profiles, reading labels and share rows
' from InputRange on the workbook's first worksheet. Pie charts come from CreatePieChart, and a
' clustered column chart sets actual against predicted shares when actuals exist. activeCellName
' always holds the most recently placed sheet, so each new chart sheet is moved right after it,
' keeping the order Actual, Predicted, Actual vs. Predicted, then one sheet per new profile.
' activeCellNamesColumn tracks which InputRange column holds the next chart's data.
Imports System.Data.OleDb
Imports System.Environment
Imports System.Windows.Forms

Imports Microsoft.Office.Interop
Imports ExcelAlias = Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    Protected Shared Sub CreateMarketShareCharts(ByVal applicationObject As Object, ByVal wb As ExcelAlias._Workbook, ByVal InputRange As Excel.Range, _
                                                 ByVal hasActuals As Boolean, ByVal numExistingProfiles As Integer, _
                                                 ByVal numNewProfiles As Integer, ByVal newProfileNames() As String)
        ' Create pie charts to analyze how the different profiles performed

        If wb Is Nothing Then
            Throw New ArgumentNullException("wb")
        End If
        If InputRange Is Nothing Then
            Throw New ArgumentNullException("InputRange")
        End If

        Dim firstRow, chartNames As Object
        Dim outputWorksheet As Object = wb.Sheets(1)

        ' Label the individual outcome charts
        firstRow = InputRange.Rows(1)
        ' Label cells span numExistingProfiles + 2 columns of the first row starting at column 2;
        ' with 3 existing profiles that is columns 2 to 6.
        chartNames = outputWorksheet.Range(firstRow.Cells(1, 2), firstRow.Cells(1, 2 + numExistingProfiles + 1))

        Dim activeCellName As String
        Dim activeCellNamesColumn As Integer
        Dim profileSeries, profileChart, profileNamesRange As Object
        Dim i As Integer
        Dim chartSheetName As String

        ' With actuals, column 2 feeds the Actual chart and predictions shift to column 3; without
        ' actuals, predictions sit in column 2.
        If hasActuals Then
            CreatePieChart(applicationObject, "Actual Market Shares", "Actual", CType(outputWorksheet, Excel.Worksheet), InputRange, 2, numExistingProfiles, CType(chartNames, Excel.Range))
            wb.Sheets("Actual").Move(After:=wb.Sheets(wb.Sheets.Count))

            activeCellName = "Actual"
            activeCellNamesColumn = 3
        Else
            activeCellNamesColumn = 2
        End If

        CreatePieChart(applicationObject, "Predicted Market Shares", "Predicted", CType(outputWorksheet, Excel.Worksheet), InputRange, activeCellNamesColumn, numExistingProfiles, CType(chartNames, Excel.Range))

        ' The Predicted sheet goes after Actual when that exists, otherwise to the end of the
        ' workbook.
        If hasActuals Then
            wb.Sheets("Predicted").Move(After:=wb.Sheets("Actual"))
        Else
            wb.Sheets("Predicted").Move(After:=wb.Sheets(wb.Sheets.Count))
        End If
        activeCellName = "Predicted"
        ' New-profile data starts in the column after the predictions: column 4 with actuals,
        ' column 3 without.
        activeCellNamesColumn += 1

        If hasActuals Then
            ' Actual and predicted shares side by side in a column chart
            profileNamesRange = InputRange.Rows(2)
            ' Two rows (InputRange rows 2 and 3) by numExistingProfiles columns from column 2;
            ' plotted by rows, so series 1 is the first row and series 2 the second.
            profileNamesRange = outputWorksheet.Range(profileNamesRange.Cells(1, 2), profileNamesRange.Cells(2, 2 + numExistingProfiles))

            profileChart = applicationObject.Charts.Add
            profileChart.ChartType = Excel.XlChartType.xlColumnClustered
            profileChart.SetSourceData(profileNamesRange, Excel.XlRowCol.xlRows)

            profileSeries = profileChart.SeriesCollection(1)
            CType(profileSeries, Excel.Series).XValues = chartNames
            profileSeries.Name = "Actual Market Shares"
            profileSeries = profileChart.SeriesCollection(2)
            CType(profileSeries, Excel.Series).XValues = chartNames
            profileSeries.Name = "Predicted Market Shares"

            profileChart.Location(Where:=Excel.XlChartLocation.xlLocationAsNewSheet, Name:="Actual vs. Predicted")
            With profileChart
                .HasTitle = True
                .ChartTitle.Characters.Text = "Actual vs. Predicted Market Shares"
            End With

            wb.Sheets("Actual vs. Predicted").Move(After:=wb.Sheets(activeCellName))

            activeCellName = "Actual vs. Predicted"
        End If

        ' Create charts by looping through new profiles
        If numNewProfiles >= 0 Then
            ' The loop is inclusive, so newProfileNames needs an element at index numNewProfiles;
            ' a value of -1 skips it.
            For i = 0 To numNewProfiles
                ' For i = 0 and a name "Gold", the sheet is named "1 - Gold".
                chartSheetName = (i + 1).ToString & " - " & newProfileNames(i)

                ' Each new profile reads its own column and passes a count one larger than the
                ' Actual and Predicted charts.
                CreatePieChart(applicationObject, "...with " & newProfileNames(i), chartSheetName, CType(outputWorksheet, Excel.Worksheet), InputRange, activeCellNamesColumn + i, numExistingProfiles + 1, CType(chartNames, Excel.Range))

                wb.Sheets(chartSheetName).Move(After:=wb.Sheets(activeCellName))

                activeCellName = chartSheetName
            Next
        End If

        ' Set the application back to the original sheet
        outputWorksheet.Select()

    End Sub
End Class
