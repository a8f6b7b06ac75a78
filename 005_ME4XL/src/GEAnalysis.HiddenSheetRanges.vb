' Writes a "Cell Ranges" block onto a worksheet, as the trace text labels the hidden worksheet: a
' bold header at B2 and then five label/value rows beneath it. SetCell does all value and font
' work for each cell, while WriteCellRanges adds the fill and borders around it. Row and column
' positions come from the class-level counters iRowH and iColH, which WriteCellRanges resets to
' zero before use. The values come from a CellRanges instance whose five string fields map
' one-to-one onto the five rows.
Imports System.Math
Imports ME4XL.GMath.GeneralMatrix
Imports ME4XL.GMath
Imports ME4XL.GMath.CDirectVectorSpace
Imports ME4XL.ParLCIA
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class GEAnalysis

    ''' <summary>
    ''' Puts one value in a range and applies every font, lock, wrap and alignment setting in a
    ''' single call, so unspecified options fall back to their defaults instead of keeping earlier
    ''' formatting. For example, a cell written with defaults ends up unlocked, not bold, size 10,
    ''' with colour index 0. Fill and borders are not touched, so callers may set them before or
    ''' after this call.
    ''' </summary>
    Private Sub SetCell(ByVal rng As Excel.Range, ByVal value As String, Optional ByVal size As Integer = 10, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal colorIndex As Integer = 0, Optional ByVal locked As Boolean = False, Optional ByVal wrapText As Boolean = False, Optional ByVal HorAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignGeneral, Optional ByVal VerAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignCenter)
        With rng
            .Value = value
            .Font.Size = size
            .Font.Bold = bold
            .Font.Italic = italic
            .Font.ColorIndex = colorIndex
            .Locked = locked
            .WrapText = wrapText
            .HorizontalAlignment = HorAlign
            .VerticalAlignment = VerAlign
        End With
    End Sub

    ''' <summary>
    ''' Lays out a two-column table anchored at B2: labels in column B and the matching CellRanges
    ''' strings in column C. Each value is assigned as it stands, and Excel treats a string starting
    ''' with "=" as a formula.
    ''' </summary>
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Excel.Worksheet, ByVal CurrCellRange As CellRanges)
        Dim rngStart As Excel.Range

        Trace.WriteLine("    Writing cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Both counters are shared fields of the class, so they are zeroed here to place rows
        ' relative to B2 regardless of what ran before. After this method returns, iRowH is left
        ' at 5.
        iRowH = 0
        iColH = 0


        '-----------------------
        'Cell Range Headers
        '-----------------------
        rngStart = CurrWorksheet.Range("B2")
        With rngStart
            SetCell(rngStart, "Cell Ranges", 14, True, True, 41)
            ' Widens B and C, the label and value columns, to 14 characters.
            CurrWorksheet.Columns(.Column).ColumnWidth = 14
            CurrWorksheet.Columns(.Column + 1).ColumnWidth = 14

            ' The counter is increased before each row, so row 0 stays with the header and the
            ' five data rows fall at offsets 1 to 5. Because every Offset is taken from rngStart,
            ' iRowH = 3 gives B5 for the VerticalRatings label and C5 for its value.
            iRowH += 1
            With .Offset(iRowH, iColH)
                ' Label cells get colour index 15 as a solid fill and a thin automatic-colour
                ' border. The value cell beside each label gets only the solid pattern and border,
                ' with no colour index set here.
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH), HorizontalRatings)
            With .Offset(iRowH, iColH + 1)
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                                Excel.XlLineStyle.xlContinuous,
                                                Excel.XlBorderWeight.xlThin,
                                                Excel.XlColorIndex.xlColorIndexAutomatic
                                                )
            End With
            ' The value cell is written with SetCell defaults, so it is left unlocked.
            SetCell(.Offset(iRowH, iColH + 1), CurrCellRange.sHorizontalRatings)

            iRowH += 1
            With .Offset(iRowH, iColH)
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH), HorizontalWeights)
            With .Offset(iRowH, iColH + 1)
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH + 1), CurrCellRange.sHorizontalWeights)

            iRowH += 1
            With .Offset(iRowH, iColH)
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH), VerticalRatings)
            With .Offset(iRowH, iColH + 1)
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH + 1), CurrCellRange.sVerticalRatings)

            iRowH += 1
            With .Offset(iRowH, iColH)
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH), VerticalWeights)
            With .Offset(iRowH, iColH + 1)
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH + 1), CurrCellRange.sVerticalWeights)

            ' Fifth and last data row, which ends the table at row 7 (B7:C7).
            iRowH += 1

            With .Offset(iRowH, iColH)
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH), MarketSizes)
            With .Offset(iRowH, iColH + 1)
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(
                                Excel.XlLineStyle.xlContinuous,
                                Excel.XlBorderWeight.xlThin,
                                Excel.XlColorIndex.xlColorIndexAutomatic
                                )
            End With
            SetCell(.Offset(iRowH, iColH + 1), CurrCellRange.sMarketSizes)
        End With

        Trace.WriteLine("    Written cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub

    ''' <summary>
    ''' Carries the five strings written into column C: horizontal ratings, horizontal weights,
    ''' vertical ratings, vertical weights and market sizes, in that row order. Fields left Nothing
    ''' are passed straight to SetCell as the cell value.
    ''' </summary>
    Public Class CellRanges
        Public sHorizontalRatings As String
        Public sHorizontalWeights As String
        Public sVerticalRatings As String
        Public sVerticalWeights As String
        Public sMarketSizes As String
    End Class

End Class
