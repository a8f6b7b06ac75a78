' Writes the fields of an RAPreferences object into a worksheet as a titled two-column table
' anchored at B2, with labels in column B and values in column C. Each of the six rows is located
' by stepping RowNum down from the B2 anchor with Offset, so the row order is fixed: segments,
' base scenario, recommended scenario, costs and gross margins, target, calibration. In every row
' the label cell is shaded and bordered, and the value cell is bordered, before SetCell writes the
' text. Timestamped trace lines mark the start and end of the write.
Imports C = ConjointLib
Imports G = GeneralLib
Imports M = MathLib

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Diagnostics
Imports System.Math
Partial Public Class ResourceAllocation

    '***************************************************************************
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Object, ByVal CurrCellRange As RAPreferences)

        ' Declared as Object, so every Range, Offset and Columns call on it is late-bound; it
        ' stays fixed at B2 and each row is reached by offsetting from it.
        Dim xlCurRange As Object
        Dim RowNum As Integer
        Dim ColNum As Integer

        Trace.WriteLine("    Writing cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' These offsets are relative to B2. ColNum never changes from 0, so labels go in column B
        ' (Offset ColNum) and values in column C (Offset ColNum + 1).
        RowNum = 0
        ColNum = 0
        xlCurRange = CurrWorksheet.Range("B2")
        ' The title occupies B2 itself, so the first data row begins at Offset(1, 0), which is B3.
        SetCell(xlCurRange, "RA preferences", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Sets the width of the label column (B), which is the column of the anchor cell.
        With CurrWorksheet.Columns(xlCurRange.Column)
            .ColumnWidth = 21
        End With

        ' Sets the width of the value column (C), one to the right of the anchor.
        With CurrWorksheet.Columns(xlCurRange.Column + 1)
            .ColumnWidth = 14
        End With

        'No of segments input
        RowNum = RowNum + 1

        ' With RowNum = 1 this is B3. The following rows land on B4 through B8 in the order they
        ' are written.
        With xlCurRange.Offset(RowNum, ColNum)
            ' Label cells are filled with palette index 15. The value cells below get the same
            ' solid pattern and border but no colour index.
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        SetCell(xlCurRange.Offset(RowNum, ColNum), "Number of Segments", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' The value cell is bordered even when no value is written into it, so an empty entry
        ' still shows as a framed blank cell.
        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' A segment count of zero or less writes nothing. For example, NoOfSegments = 0 leaves C3
        ' formatted but empty.
        If CurrCellRange.NoOfSegments > 0 Then
            SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.NoOfSegments, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        End If

        'Base Scenario Cell Range
        RowNum = RowNum + 1

        With xlCurRange.Offset(RowNum, ColNum)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' The label text here comes from DefaultBaseScenario rather than a literal, as it does for
        ' the recommended scenario, target and calibration rows.
        SetCell(xlCurRange.Offset(RowNum, ColNum), DefaultBaseScenario, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' Unlike the other value rows, the base scenario value is written without a null or empty
        ' check, so C4 is always passed to SetCell.
        SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.BaseScenarioCellRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'Recommended Scenario Cell Range
        RowNum = RowNum + 1

        With xlCurRange.Offset(RowNum, ColNum)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        SetCell(xlCurRange.Offset(RowNum, ColNum), DefaultRecommendedScenario, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' The recommended scenario value is also written unguarded, into C5.
        SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.RecommendedScenarioCellRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'Costs and Gross Margins Cell Range
        RowNum = RowNum + 1

        With xlCurRange.Offset(RowNum, ColNum)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        SetCell(xlCurRange.Offset(RowNum, ColNum), "Costs And Gross Margins Cell Range", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' A Nothing or empty string skips the write and leaves C6 blank.
        If Not String.IsNullOrEmpty(CurrCellRange.CostsAndGrossMarginsCellRange) Then
            SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.CostsAndGrossMarginsCellRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        End If


        'Target Cell Range
        RowNum = RowNum + 1

        With xlCurRange.Offset(RowNum, ColNum)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        SetCell(xlCurRange.Offset(RowNum, ColNum), DefaultTargetCell, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' The same empty check applies to the target range in C7.
        If Not String.IsNullOrEmpty(CurrCellRange.TargetCellRange) Then
            SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.TargetCellRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        End If


        'Calibration Range
        RowNum = RowNum + 1

        With xlCurRange.Offset(RowNum, ColNum)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        SetCell(xlCurRange.Offset(RowNum, ColNum), DefaultCalibrationRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With xlCurRange.Offset(RowNum, ColNum + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        End With

        ' The calibration range goes in C8, which is the last row of the table, and it is skipped
        ' when empty.
        If Not String.IsNullOrEmpty(CurrCellRange.CalibrationRange) Then
            SetCell(xlCurRange.Offset(RowNum, ColNum + 1), CurrCellRange.CalibrationRange, 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        End If


        ' This trace line, together with the one at the start, brackets the whole write with
        ' timestamps, so the elapsed time can be read from the trace output.
        Trace.WriteLine("    Written cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub

End Class
