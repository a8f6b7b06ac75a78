' Builds the Excel analysis workbook: adds a workbook, trims it to one renamed, formatted sheet,
' then adds a scenario chart and one sensitivity chart per entry in _SensitivityChartRngs, and
' finally puts the analysis sheet first.
Imports Microsoft.Office.Interop
Imports System
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.Math
Imports System.ArgumentOutOfRangeException
Imports pdq = Microsoft.Office.Interop.Excel
Partial Public Class BassAnalysis

#Region " Properties "

#End Region


#Region " Methods"

    Private Sub CreateAnalysisWks()
        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Try
            _wbAnalysis = xlApp.Workbooks.Add

        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' Rethrows after logging so callers still see the original failure.
            Throw
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim wksCount As Integer = _wbAnalysis.Worksheets.Count
        ' Deletes from the highest index down so lower indices stay valid; with 3 sheets, sheets 3
        ' and 2 go, leaving sheet 1.
        Do While wksCount >= 2
            _wbAnalysis.Worksheets.Item(wksCount).Delete()
            wksCount -= 1
        Loop
        _wksAnalysis = _wbAnalysis.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksAnalysis.Name = "Bass Forecasting"
        Trace.WriteLine("    Modified worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksAnalysis.Columns("A:A").ColumnWidth = 2
        FormatBASSAnalysis()
        Dim mysht As String = AddScenarioChart()


        _wksAnalysis.Visible = Excel.XlSheetVisibility.xlSheetHidden
        xlApp.ScreenUpdating = True
        For m As Integer = 0 To _SensitivityChartRngs.Count - 1
            mysht = AddSensitivityChart(m)
            ' Moving each new chart sheet after the current last sheet keeps the sensitivity
            ' charts in range order.
            _wbAnalysis.Sheets(mysht). _
                Move(, _wbAnalysis.Sheets(_wbAnalysis.Sheets.Count))
            xlApp.ScreenUpdating = True
        Next m

        _wksAnalysis.Visible = Excel.XlSheetVisibility.xlSheetVisible
        ' Moving before Sheets(1) places the analysis sheet ahead of every chart sheet.
        _wksAnalysis.Move(_wbAnalysis.Sheets(1))
    End Sub

#End Region

End Class
