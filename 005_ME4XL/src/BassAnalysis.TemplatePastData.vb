' Builds the past-data input block of the Bass analysis template worksheet: a titled table with
' one row per past and forecast period, whose data columns depend on whether past adoption data
' and the Bass model are available. The method moves down the sheet through the shared row cursor
' _iRow, relative to the anchor _rngTmpl and the column _iCol, so earlier blocks must already have
' set those. It shades and borders the table and outlines the input areas. It records their
' addresses in BASSPref and seeds the cells with starting values and chained formulas.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports Microsoft.Office

Partial Public Class BassAnalysis

#Region "Classes"
    ''' <summary>
    ''' Title takes one row, and each element of Description takes its own row below it, with the
    ''' table header row after them. On return _iRow still points at that header row, not past the
    ''' last period row, so the next block must add its own offset.
    ''' </summary>
    Private Sub FormatPastData(ByVal Title As String, ByVal Description() As String)

        Trace.WriteLine("       Creating Past Data block " & Now().ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim inx As Integer
        Dim icol As Integer
        Dim strAdstring As String
        Dim strIncrement As String
        Dim rngTitle As Object

        ' Six rows of spacing separate this block from the row the cursor last pointed at.
        _iRow += 6
        SetCell(_rngTmpl.Offset(_iRow, _iCol), Title, 14, True, True, 41, , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        For inx = 0 To Description.GetUpperBound(0)
            _iRow += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol), Description.GetValue(inx), 10, True, False, 48, , , , XlHAlign.xlHAlignCenter, "General")
        Next inx

        _iRow += 1
        ' The row-heading column spans the header row plus one row per period. With 3 past and 2
        ' forecast periods it covers 6 cells in column _iCol.
        rngTitle = _
        _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow + _
        (_iForecastPeriods + _iPastPeriods), _iCol))

        Trace.WriteLine("       formatting Row headings for " & rngTitle.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()

        With rngTitle.Interior
            .ColorIndex = 15
            .Pattern = XlPattern.xlPatternSolid
        End With

        rngTitle.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

        ' Inside borders are only requested when the range has more than one cell, since a single
        ' cell has no inside edges.
        If rngTitle.Columns.Count > 1 Or rngTitle.Rows.Count > 1 Then

            With rngTitle.Borders(XlBordersIndex.xlInsideHorizontal)

                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic

            End With
        End If

        Trace.WriteLine("       formated Row headings for " & rngTitle.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()

        ' Column Titles
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Period / Data", 10, True, False, , , True, XlHAlign.xlHAlignLeft, XlHAlign.xlHAlignCenter, "General")
        ' Periods are numbered 1 to past plus forecast, with past periods first, so row _iRow +
        ' inx belongs to period inx.
        For inx = 1 To (_iForecastPeriods + _iPastPeriods)
            SetCell(_rngTmpl.Offset(_iRow + inx, _iCol), inx, 10, True, , , , True, XlHAlign.xlHAlignLeft, XlHAlign.xlHAlignCenter, "General")
        Next inx

        ' icol counts the data columns given to the header row, and later ranges use _iCol + icol
        ' as their right edge. It is 4 with both flags, 2 with only one, and 0 with neither.
        icol = 0
        If _bBassModelAvailable And _bPastPeriodsAvailable Then

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Adoptions/ Period", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Cumulated Adoptions", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Relative Price", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Relative Advertising", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

        ElseIf Not _bBassModelAvailable And _bPastPeriodsAvailable Then

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Adoptions/ Period", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Cumulated Adoptions", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        ElseIf _bBassModelAvailable And Not _bPastPeriodsAvailable Then
            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Relative Price", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
            icol += 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol + icol), "Relative Advertising", 10, True, , , , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        End If

        Dim tRange As Object
        Dim rngIndentRange As Object

        rngIndentRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow, _iCol + icol))
        Trace.WriteLine("       formatting Column headings for " & rngIndentRange.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()

        With rngIndentRange.Interior
            .ColorIndex = 15
            .Pattern = XlPattern.xlPatternSolid
        End With

        rngIndentRange.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        If rngIndentRange.Columns.Count > 1 Or rngIndentRange.Rows.Count > 1 Then
            With rngIndentRange.Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        Trace.WriteLine("       formated Column headings for " & rngIndentRange.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()

        Trace.WriteLine("       formating Past Data for " & rngIndentRange.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()

        ' The body grid covers every period row and all data columns, and excludes the header row.
        tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol), _rngTmpl.Offset(_iRow + (_iForecastPeriods + _iPastPeriods), _
                                                   _iCol + icol))

        With tRange
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

            If .Columns.Count > 1 Then
                With .Borders(XlBordersIndex.xlInsideVertical)

                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic

                End With
            End If
            If .Rows.Count > 1 Then
                With .Borders(XlBordersIndex.xlInsideHorizontal)

                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic

                End With
            End If

        End With

        ' Dashed medium outlines mark the cells meant to be filled in. With 3 past and 2 forecast
        ' periods, the past data area is rows 1 to 3 across columns +1 to +4, and the levels area
        ' is rows 4 to 5 across only columns +3 to +4.
        If _bBassModelAvailable And _bPastPeriodsAvailable Then
            tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _iPastPeriods, _
                                                         _iCol + icol))
            tRange.BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)

            tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + _iPastPeriods + 1, _iCol + 3), _rngTmpl.Offset(_iRow + _
                (_iForecastPeriods + _iPastPeriods), _iCol + icol))
            tRange.BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)

            ' Adoption cells in forecast rows lie outside both outlined areas and are greyed.
            tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + _iPastPeriods + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _
                (_iForecastPeriods + _iPastPeriods), _iCol + 2))
            tRange.Interior.ColorIndex = 15
            ' The outlined ranges are stored in BASSPref as address text prefixed with the
            ' worksheet name, so they can be resolved later as references.
            BASSPref.BASSPastDataRange = "''" & _wksBASSTmpl.Name & "'!" & _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _iPastPeriods, _
                _iCol + icol)).Address
            BASSPref.PriceOrAdvertisingLevelsRange = "''" & _wksBASSTmpl.Name & "'!" & _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + _iPastPeriods + 1, _iCol + 3), _rngTmpl.Offset(_iRow + _
                                    (_iForecastPeriods + _iPastPeriods), _iCol + icol)).Address

        ElseIf _bBassModelAvailable And Not _bPastPeriodsAvailable Then
            ' Without past columns, price and advertising are the first two data columns, and this
            ' outline spans _iForecastPeriods rows from the first period row.
            tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _
            (_iForecastPeriods), _iCol + icol))
            tRange.BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
            BASSPref.PriceOrAdvertisingLevelsRange = "''" & _wksBASSTmpl.Name & "'!" & _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _
                                    (_iForecastPeriods), _iCol + icol)).Address
        ElseIf Not _bBassModelAvailable And _bPastPeriodsAvailable Then
            tRange = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _
            (_iPastPeriods), _iCol + icol))

            tRange.BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
            BASSPref.BASSPastDataRange = "''" & _wksBASSTmpl.Name & "'!" & _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + _
                                    (_iPastPeriods), _iCol + icol)).Address
        End If

        ' When neither flag is set, tRange here still refers to the body grid.
        Trace.WriteLine("       formated Past Data for " & tRange.Address.ToString & " " & Now().ToString(format:="H:mm:ss:ffff"))
        Trace.Flush()


        strAdstring = ""
        strIncrement = ""

        ' icol now becomes the offset of the Bass columns: 0 when there are no past columns, and 2
        ' after the adoption and cumulated columns have been filled.
        icol = 0

        If _bPastPeriodsAvailable Then

            For inx = 1 To _iPastPeriods

                ' Each past period starts with zero adoptions.
                SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + 1), "0", 10, False, , , , False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                ' Dollar signs are stripped so the address can be spliced into formula text as a
                ' relative A1 reference, for example $B$10 becomes B10.
                Dim sCellQty As String = _rngTmpl.Offset(_iRow + inx, _iCol + 1).AddressLocal(, , XlReferenceStyle.xlA1).Replace("$", "")

                ' The first cumulated cell adds to C4, and each later one adds its own period's
                ' adoptions to the previous cumulated cell. For example, =C4+B10 then =C10+B11
                ' give a running total.
                If inx = 1 Then
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + 2), "=C4+" & sCellQty, 10, False, , , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                Else
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + 2), "=" & strAdstring & "+" & sCellQty, 10, False, , , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                End If

                ' Remembers this row's cumulated cell so the next row can build on it.
                strAdstring = _
                _rngTmpl.Offset(_iRow + inx, _iCol + 2).AddressLocal(, , XlReferenceStyle.xlA1).Replace("$", "")

            Next inx
            icol = 2

        End If

        If _bBassModelAvailable Then
            For inx = 1 To (_iForecastPeriods + _iPastPeriods)

                ' Period 1 starts price and advertising at a relative level of 1, and each later
                ' row refers to the cell above it, so a value typed into any row carries down
                ' until it is overwritten. strAdstring still holds the last cumulated address from
                ' the past loop, but this branch never reads it and it is reassigned before the
                ' second row.
                If inx = 1 Then
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + icol + 1), "1", 10, False, True, , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + icol + 2), "1", 10, False, True, , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                Else
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + icol + 1), "=" & strAdstring, 10, False, True, , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                    SetCell(_rngTmpl.Offset(_iRow + inx, _iCol + icol + 2), "=" & strIncrement, 10, False, True, , True, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
                End If
                strAdstring = _
                _rngTmpl.Offset(_iRow + inx, _iCol + icol + 1).AddressLocal(, , XlReferenceStyle.xlA1).Replace("$", "")

                ' strIncrement tracks the advertising column in the same way strAdstring tracks
                ' the price column.
                strIncrement = _
                _rngTmpl.Offset(_iRow + inx, _iCol + icol + 2).AddressLocal(, , XlReferenceStyle.xlA1).Replace("$", "")

            Next inx

        End If
        Trace.WriteLine("       Created Past Data block " & Now().ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub
#End Region

End Class
