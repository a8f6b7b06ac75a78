' Writes MNL preference values onto a worksheet as a block of labelled rows, and declares the
' object that carries them. A caller fills an MNLPreferences instance, whose fields are strings
' apart from one Boolean flag, and passes it with the target sheet to WriteCellRanges. That method
' writes a heading at B2, then moves down one row per preference, putting a shaded, bordered label
' in column B and the field's text in a bordered cell in column C. A timestamped trace line is
' written before and after the block. The enumeration at the end lists four states and is not
' referenced by the writer.
Imports System.Data.OleDb
Imports MEXCore
Imports System.Math
Imports Utils
Imports DotNetMatrix
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class MNLAnalysis

#Region "class MNLPreferences"
    ''' <summary>
    ''' Class to store user preferences specific to MNL analysis.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MNLPreferences

#Region "MNL Variables"
        ''' <summary>
        ''' The only non-string preference, defaulting to True; WriteCellRanges does not put it on
        ''' the sheet, so its value lives only in this object.
        ''' </summary>
        Public bGenerateConst As Boolean = True
        ''' <summary>
        ''' Starts as the text form of Choice rather than empty, so a fresh instance already has a
        ''' value for the first pair written by WriteCellRanges, which lands in cell C3.
        ''' </summary>
        Public IdPresent As String = CStr(Choice)
        ''' <summary>
        ''' This and the following string fields start empty and are handed to SetCell unchanged, so
        ''' a field the caller never sets still produces a value cell, one holding an empty string.
        ''' </summary>
        Public Cases As String = String.Empty
        Public Alternatives As String = String.Empty
        Public ChoiceCellRange As String = String.Empty
        Public SignificanceLevel As String = String.Empty
        Public Holdout As String = String.Empty
        Public AsPercentage As String = String.Empty
        Public HoldoutPercent As String = String.Empty
        Public LastCase As String = String.Empty
#End Region


    End Class

#End Region

#Region "Templates to Excel"

#Region "Write to Excel"

    ''' <summary>
    ''' Lays out nine label/value pairs under a heading, each positioned by Offset from the single
    ''' anchor rTempCellRange. xIncrementRow grows by one per pair while xIncrementColumn stays 0,
    ''' so labels sit at column offset 0 and values at offset 1. Each pair repeats the same three
    ''' steps: format the label cell, format the value cell, then write both through SetCell. Adding
    ''' a preference means copying one block and placing it where its row should fall, since every
    ''' block after it then moves down one row.
    ''' </summary>
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Excel.Worksheet,
                                   ByVal CurrCellRange As MNLPreferences)
        Dim xIncrementColumn As Integer
        Dim xIncrementRow As Integer
        Dim rTempCellRange As Excel.Range
        Dim sMessage1 As String = "    Writing cell ranges in the hidden worksheet "

        ' The two trace lines bracket the whole write with H:mm:ss:ffff timestamps, and each flush
        ' pushes the line to the listeners at once, so the gap between the two stamps gives the
        ' time spent writing to the sheet.
        Trace.WriteLine(sMessage1 & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        xIncrementRow = 0
        xIncrementColumn = 0
        ' B2 is the only fixed address; with row offsets starting at 1 the labels land in B3 to
        ' B11 and the values in C3 to C11, e.g. LastCase after nine increments ends in C11.
        rTempCellRange = CurrWorksheet.Range("B2")

        SetCell(rTempCellRange, "Customer Choice preferences", 14, True, True, 41, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        ' Widths are taken from the anchor's column number (B is column 2, so columns 2 and 3 are
        ' sized), which keeps the label and value columns matched to the block if the anchor
        ' moves.
        CurrWorksheet.Columns(rTempCellRange.Column).ColumnWidth = 21
        CurrWorksheet.Columns(rTempCellRange.Column + 1).ColumnWidth = 14

        ' Row offset 1 is the first pair, directly under the heading.
        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            ' ColorIndex 15 shades only the label cells; the value cells get the solid pattern and
            ' the border but no ColorIndex, which sets them apart from their labels.
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Id present?", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        ' The value goes in as the field's string, so counts and percentages reach the cell in
        ' whatever text form the caller stored.
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.IdPresent, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        ' The two count pairs follow: cases on offset 2, alternatives on offset 3.
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Number of cases", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.Cases, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Number of alternatives", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.Alternatives, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        ' Offset 4 holds the choice range as plain text, so the address is stored in the cell
        ' rather than linked to that range.
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Choice Cell Range", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.ChoiceCellRange, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        ' Significance level, holdout, the percentage flag and the holdout percentage fill offsets
        ' 5 through 8 with the same label-then-value formatting.
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Significance Level", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.SignificanceLevel, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "HoldOut", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.Holdout, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "As a Percentage", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.AsPercentage, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Holdout Percent", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.HoldoutPercent, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        ' Final pair at offset 9; a block added after this one would sit at offset 10, cell B12.
        xIncrementRow += 1
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn)
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn), "Last case of each respondent", 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
        With rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1)
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        SetCell(rTempCellRange.Offset(xIncrementRow, xIncrementColumn + 1), CurrCellRange.LastCase, 10, False, False, 0, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)

        ' Closing timestamp, paired with the opening one to time the write.
        Trace.WriteLine("    Written cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub
#End Region

#End Region

#Region "Enumerators"

    ''' <summary>
    ''' Without explicit values the members count up from 0: None is 0, SimpleTemplate 1,
    ''' InteractiveTemplate 2 and Analysis 3, so a variable of this type that is never assigned
    ''' reads as None.
    ''' </summary>
    Private Enum enMNL
        None
        SimpleTemplate
        InteractiveTemplate
        Analysis
    End Enum

#End Region
End Class
