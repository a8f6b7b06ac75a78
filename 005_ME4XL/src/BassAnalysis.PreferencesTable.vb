' Renders a BASSPreferences object as a formatted two-column table in an Excel worksheet: a title
' at B2, then one row per preference with a caption in column B and its value in column C.
' WriteCellRanges reaches the sheet through late-bound calls on an Object and passes each cell to
' SetCell, styling each cell pair before filling it. Eight rows are always written. Seven more
' follow only while the class's _CurrentJob field equals enBASS.Analysis, so that field must be
' set before the call. Timestamped trace lines mark the start and end of the work.
#Region " Imports "

Imports System.Diagnostics
Imports System.math


Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports PLUSConsts
Imports PLUSEnums


Imports MEXLfile
Imports MEXLutils

#End Region

Partial Public Class BassAnalysis
#Region " Private functions "

    ''' <summary>
    ''' Builds the table from the top down by moving one row offset from a fixed anchor cell.
    ''' Nothing is read back from the sheet, and whatever sits in the covered cells is overwritten.
    ''' Because CurrWorksheet is typed Object, every Range, Columns and Offset call is resolved only
    ''' at run time, so a misspelled member fails when it runs rather than when it compiles.
    ''' CurrCellRange must not be Nothing, since each value cell reads one of its members.
    ''' </summary>
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Object, ByVal CurrCellRange As BASSPreferences)
        ' The format gives 24-hour time with four fractional-second digits, for example
        ' 9:05:03:1234. Comparing this start message with the closing one shows how long the write
        ' took.
        Trace.WriteLine("    Writing cell ranges in the hidden worksheet " & _
                        Now.ToString("H:mm:ss:ffff"))
        ' Flushing sends the message to the trace listeners at once instead of leaving it
        ' buffered.
        Trace.Flush()

        ' row is an offset from B2, not a sheet row number. col stays 0 throughout, so col
        ' addresses column B and col + 1 addresses column C.
        Dim row As Integer = 0
        Dim col As Integer = 0

        ' B2 anchors every later Offset, so moving the whole table means changing only this
        ' address.
        Dim CurrCell = CurrWorksheet.Range("B2")

        ' The title gets its own argument set. Every later caption and value call shares the same
        ' one, 6 + 4, False, False, 0, False, False, so the body cells look alike.
        SetCell(CurrCell, _
                "BASS preferences", _
                14, True, True, 41, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' CurrCell.Column is 2 for column B, so this widens the caption column and the next block
        ' widens column C for the values. ColumnWidth is measured in characters of the workbook's
        ' standard font.
        With CurrWorksheet.Columns(CurrCell.Column)
            .ColumnWidth = 21
        End With
        With CurrWorksheet.Columns(CurrCell.Column + 1)
            .ColumnWidth = 27
        End With

        ' Each section raises row before it writes anything. The first pair therefore lands at
        ' offset 1, in B3 and C3, directly under the title.
        row += 1
        With CurrCell.Offset(row, col)
            ' Caption cells get palette index 15 as a fill. Value cells get the same solid pattern
            ' and thin border but no ColorIndex, which keeps the two columns visually apart.
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        'Generalized BASS Model?
        SetCell(CurrCell.Offset(row, col), _
                "Generalized Bass Model?", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' In every pair the style is applied before the content, so anything SetCell itself
        ' applies comes after this pattern and border.
        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With


        ' The member is handed to SetCell as it stands, so what appears in C3 depends on how
        ' SetCell turns that value into cell content.
        SetCell(CurrCell.Offset(row, col + 1), _
                CurrCellRange.GeneralizedBassModel, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Every following section repeats the same five steps: raise row, style the caption, write
        ' the caption, style the value, write the value. To add a preference, insert one such
        ' block at the wanted position; every later row then moves down by one.
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        'Bass Parameters Cell Range
        SetCell(CurrCell.Offset(row, col), "Bass Parameters Cell Range", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.BASSParametersRange, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Number Of Forecasting Periods
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        ' Worked position: this is the third pair, at offset 3, so the caption goes in B5 and its
        ' value in C5.
        SetCell(CurrCell.Offset(row, col), _
                "Number of Forecasting Periods", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        ' Rows are matched to members only by their order in this method, so the caption written
        ' above and the member read here must be kept together when rows are reordered.
        SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.NumOfForecastingScenario, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'Forecasting Scenario Cell Range
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col), _
                "Forecasting Scenario Cell Range", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col + 1), _
                CurrCellRange.ForecastingScenarioCellRange, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Past Data?
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        ' At offset 5 this caption lands in B7, with its value in C7.
        SetCell(CurrCell.Offset(row, col), _
                "Past Data?", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col + 1), _
                CurrCellRange.PastData, 6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Past Periods
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col), _
                "Past Periods", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col + 1), _
                CurrCellRange.NumOfPastPeriods, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Bass Past Data Cell Range
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col), _
                "Bass Past Data Cell Range", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        ' Offset 7 puts this pair in B9 and C9.
        SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.BASSPastDataRange, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Price/Advertising levels
        row += 1
        With CurrCell.Offset(row, col)
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        SetCell(CurrCell.Offset(row, col), _
                "Price/Advertising levels", _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        With CurrCell.Offset(row, col + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        End With

        ' This is the last unconditional row, at offset 8. Outside an Analysis job the table
        ' therefore ends at B10:C10.
        SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.PriceOrAdvertisingLevelsRange, _
                6 + 4, False, False, 0, False, False, _
                XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")


        ' Only the Analysis job adds the sensitivity block. For any other _CurrentJob value, row
        ' stops at 8 and none of the members read inside this If are accessed.
        If _CurrentJob = enBASS.Analysis Then
            'Sensitivity analysis option
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Sensitivity analysis option", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            ' Continuing from offset 8, this pair is at offset 9, which is B11 and C11.
            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.SensitivityAnalysis, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            ' Paramter p?
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Parameter p?", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            ' Yes/no rows and their value rows alternate from here, for p, q and market potential
            ' in turn, at offsets 10 through 15.
            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.ParameterP, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            ' Parameter p Value
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Parameter p Value", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.ParameterPValue, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")


            'Parameter q?
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Parameter q?", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.ParameterQ, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")


            'Parameter q Value
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Parameter q Value", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.ParameterQValue, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            ' Market Potential?
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Market Potential?", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            ' MarketPotetial and MarketPotetialValue must match the member names declared on
            ' BASSPreferences. Because CurrCellRange is strongly typed, renaming them on only one
            ' side stops the code from compiling.
            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.MarketPotetial, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            ' Market Potential Value
            row += 1
            With CurrCell.Offset(row, col)
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            SetCell(CurrCell.Offset(row, col), _
                    "Market Potential Value", _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            With CurrCell.Offset(row, col + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            End With

            ' This last row sits at offset 15, so a full Analysis table runs from B2 down to C17.
            SetCell(CurrCell.Offset(row, col + 1), CurrCellRange.MarketPotetialValue, _
                    6 + 4, False, False, 0, False, False, _
                    XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        End If


        ' Both paths end here. No exception handling surrounds the writes, so if any late-bound
        ' call throws, this closing message is never logged.
        Trace.WriteLine("    Written cell ranges in the hidden worksheet " & _
                        Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub


#End Region

End Class
