' Writes per-respondent variance diagnostics for the metric vector preference map into an Excel
' worksheet, then a bordered summary block of averages. prefVariance holds two parallel arrays:
' index 0 is total variance and index 1 is proportion explained. Each array has one entry per
' respondent, followed by the averages at index nrw. All rows are placed relative to startRow,
' below the grid heading drawn by FormatGrid.
Imports PLUSManaged.Core
Imports GeneralMatrix
Imports ConjointLib.FindUtility
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel
Partial Public Class Positioning

    ''' <summary>
    ''' Each inner array of prefVariance needs at least nrw+1 elements; with nrw=3, indices 0 to 2
    ''' fill respondent rows and index 3 fills the summary.
    ''' </summary>
    Public Sub AddPrefDiagnosticsForVector(ByRef wks As Object, ByVal startRow As Integer, ByRef prefVariance As Array(), ByVal nrw As Integer)

        FormatGrid(wks, startRow + 1, 2, nrw, 2, "Diagnostics for Preference Map (Metric Vector Model)", "Variance explained.", 0, "x", "y")
        Dim i As Integer

        wks.Cells(3 + startRow, 2).Value = "Respondent #"
        wks.Cells(3 + startRow, 3).Value = "Total Variance"
        wks.Cells(3 + startRow, 4).Value = "Proportion of Variance Explained"
        ' Respondent rows start one below the header row; with startRow=0 and nrw=3 they occupy
        ' rows 4 to 6. When nrw is 0, no rows are written.
        For i = 0 To nrw - 1
            wks.Cells(4 + i + startRow, 2).Value = i + 1
            wks.Cells(4 + i + startRow, 3).Value = prefVariance(0)(i)
            wks.Cells(4 + i + startRow, 4).Value = prefVariance(1)(i)
            wks.Cells(4 + i + startRow, 4).NumberFormat = "0.000"
        Next i
        ' The summary header is two rows past the last respondent, which leaves a blank row; with
        ' startRow=0 and nrw=3 it is row 9, with values on row 10.
        wks.Cells(6 + nrw + startRow, 2).Value = "# of Cases"
        wks.Cells(6 + nrw + startRow, 3).Value = "Average Fit"
        wks.Cells(6 + nrw + startRow, 4).Value = "Average Variance Accounted For"
        wks.Cells(7 + nrw + startRow, 2).Value = nrw
        wks.Cells(7 + nrw + startRow, 3).Value = prefVariance(0)(nrw)
        wks.Cells(7 + nrw + startRow, 4).Value = prefVariance(1)(nrw)
        ' Centring and borders cover both summary rows across columns 2 to 4.
        With wks.Range(wks.Cells(6 + nrw + startRow, 2), wks.Cells(7 + nrw + startRow, 4))
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            With .Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
            With .Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
            .WrapText = True
        End With
        With wks.Range(wks.Cells(6 + nrw + startRow, 2), wks.Cells(6 + nrw + startRow, 4))
            ' Palette index 15 gives only the summary header row a solid fill.
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
        End With
        With wks.Range(wks.Cells(7 + nrw + startRow, 2), wks.Cells(7 + nrw + startRow, 2))
            .NumberFormat = "0"
        End With
        With wks.Range(wks.Cells(7 + nrw + startRow, 3), wks.Cells(7 + nrw + startRow, 4))
            .NumberFormat = "0.000"
        End With
    End Sub
End Class
