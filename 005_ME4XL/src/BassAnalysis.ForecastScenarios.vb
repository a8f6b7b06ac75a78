' Builds the "Forecasting Scenarios" table on the analysis worksheet, anchored at B2, showing
' cumulated adoptions per period for each scenario row of ForecastScenarioArray. The layout has a
' label column, an optional Past Data column, one column per scenario and a trailing Market
' Potential column. Its rows are a header, rows for market potential, p and q, and then periods 0
' to _iForecastPeriods. FormatBASSAnalysis uses _iRow and _iCol as a shared cursor, writes cells
' through SetCell and FormatDataArea, and stores R1C1 reference strings and Range objects in class
' fields for use elsewhere in the class. It then optionally lays out one sensitivity block per
' scenario below the table through FormatSensitivityAnalysis.
Partial Public Class BassAnalysis
#Region " Partial Private Methods "


    ''' <summary>
    ''' Expects _wksAnalysis, ForecastScenarioArray and _iForecastPeriods to be set before the call.
    ''' When _bPastPeriodsAvailable is True it also reads _rngBassParameters, _rngBassPastData and
    ''' _iPastPeriods and writes into _PastDataRng.
    ''' </summary>
    Private Sub FormatBASSAnalysis()
        Dim a() As Double = Nothing
        ' Every cell below is addressed as an Offset from this anchor, so moving the table only
        ' needs this address changed.
        Dim oForecastRng As Object = _wksAnalysis.Range("B2")
        Dim r As Integer
        Dim iPastOffset As Integer
        Dim oRes As Object

        ' Resets the cursor. After the two increments below, _iRow is 2, and that header row is
        ' the base for all row offsets that follow.
        _iRow = 0 : _iCol = 0
        ' With past data, every scenario column is pushed one column right to leave room for the
        ' Past Data column at offset 1.
        If _bPastPeriodsAvailable Then iPastOffset = 1

        SetCell(oForecastRng.Offset(_iRow, _iCol), "Forecasting Scenarios", 14, True, False, 41, False, False, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        _iRow += 1
        SetCell(oForecastRng.Offset(_iRow, _iCol), "Cumulated adoptions per period, forecasted using different parameter scenarios.", 10, True, False, 48, False, False, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

        'Set width for Column headers column
        _wksAnalysis.Columns(oForecastRng.Column).ColumnWidth = 20.71

        _iRow += 1
        SetCell(oForecastRng.Offset(_iRow, _iCol), "Period / Forecasting Scenarios", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")


        'Define the RngEachScenarioName array.
        ReDim _RngEachScenarioName(ForecastScenarioArray.GetLength(0) - 1)
        For r = 0 To ForecastScenarioArray.GetLength(0) - 1
            ' Both corners are the same cell, so each entry refers to one scenario's header cell.
            ' Example: with past data, scenario 0 sits at offset (2, 2) from B2, which is D4;
            ' without past data it is C4.
            _RngEachScenarioName(r) = "='" & _wksAnalysis.Name & "'!" & _wksAnalysis.Range(oForecastRng.Offset(_iRow, _iCol + iPastOffset + 1 + r), oForecastRng.Offset(_iRow, _iCol + r + iPastOffset + 1)).Address(False, False, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
        Next r

        ' Spans the label column plus GetLength(0) + 1 more columns. With past data this covers
        ' label, Past Data and the scenarios; without it, the extra column is the Market Potential
        ' column.
        _RngScenariosChartColHead = _wksAnalysis.Range(oForecastRng.Offset(_iRow, _iCol), oForecastRng.Offset(_iRow, _iCol + ForecastScenarioArray.GetLength(0) + 1))

        'format row headings
        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        ' Covers the label column from the header row through the last period row: header, three
        ' parameter rows and _iForecastPeriods + 1 period rows. Example: 10 periods gives offsets
        ' 2 to 16, i.e. 15 cells.
        oRes = _wksAnalysis.Range(oForecastRng.Offset(_iRow, _iCol), oForecastRng.Offset(_iRow + _iForecastPeriods + 4, _iCol))
        Trace.WriteLine("       formatting Row headings for " & oRes.Address.ToString & " " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        With oRes
            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            ' Inside borders exist only when the range has more than one cell, so the check skips
            ' them for a single cell.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & oRes.Address.ToString & " " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        'Add the row header text.
        Trace.WriteLine("       adding row heading text  " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' The header row spans label, optional Past Data, all scenarios and Market Potential,
        ' which is one column more when past data is shown.
        If _bPastPeriodsAvailable Then
            oRes = _wksAnalysis.Range(oForecastRng.Offset(_iRow, _iCol), oForecastRng.Offset(_iRow, _iCol + ForecastScenarioArray.GetLength(0) + 2))
        Else
            oRes = _wksAnalysis.Range(oForecastRng.Offset(_iRow, _iCol), oForecastRng.Offset(_iRow, _iCol + ForecastScenarioArray.GetLength(0) + 1))
        End If
        Trace.WriteLine("       formatting Column headings for " & oRes.Address.ToString & " " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        With oRes
            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " & oRes.Address.ToString & " " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        'Add the Column header text.
        Trace.WriteLine("       adding Column headings text " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        If _bPastPeriodsAvailable Then
            _wksAnalysis.Columns(oForecastRng.Offset(_iRow, _iCol + 1).Column).ColumnWidth = 12.14
            SetCell(oForecastRng.Offset(_iRow, _iCol + 1), "Past Data", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

            ' Uses AddressLocal with its default absolute row and column, unlike the relative R1C1
            ' addresses used for the scenario references.
            _PastDataRng(0) = "='" & oForecastRng.Worksheet.Name & "'!" & oForecastRng.Offset(_iRow, _iCol + 1).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        End If
        For r = 0 To ForecastScenarioArray.GetUpperBound(0)
            _wksAnalysis.Columns(oForecastRng.Offset(_iRow, _iCol + (r + iPastOffset + 1)).Column).ColumnWidth = 12.14
            SetCell(oForecastRng.Offset(_iRow, _iCol + (r + iPastOffset + 1)), ForecastScenarioArray(r, 0), 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        Next r
        Trace.WriteLine("       added Column headings text " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        'Format the data areas.
        If _bPastPeriodsAvailable Then
            ' The data block starts one row below the header and one column right of the labels,
            ' and ends at the last period row in the Market Potential column.
            FormatDataArea(_wksAnalysis.Range(oForecastRng.Offset(_iRow + 1, _iCol + 1), oForecastRng.Offset(_iRow + (_iForecastPeriods + 4), _iCol + ForecastScenarioArray.GetLength(0) + 2)))
        Else
            FormatDataArea(_wksAnalysis.Range(oForecastRng.Offset(_iRow + 1, _iCol + 1), oForecastRng.Offset(_iRow + (_iForecastPeriods + 4), _iCol + ForecastScenarioArray.GetLength(0) + 1)))
        End If


        ' These three labels match columns 1, 2 and 3 of ForecastScenarioArray, which are written
        ' into the same rows per scenario further down.
        SetCell(oForecastRng.Offset(_iRow + 1, _iCol), "Total Market Potential", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(oForecastRng.Offset(_iRow + 2, _iCol), "Parameter p", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(oForecastRng.Offset(_iRow + 3, _iCol), "Parameter q", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        Trace.WriteLine("       added Row Header text " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        'add the period column header values
        For r = 0 To _iForecastPeriods
            ' Periods are numbered from 0, so the loop writes _iForecastPeriods + 1 labels as
            ' text.
            SetCell(oForecastRng.Offset(_iRow + r + 4, _iCol), CStr(r), 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        Next r
        Trace.WriteLine("       added Segment Descriptions text " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        ' Reference to the period-number column, from period 0 through the last period.
        _RngEachScenarioPeriods = "='" & _wksAnalysis.Name & "'!" & _wksAnalysis.Range(oForecastRng.Offset(_iRow + 4, _iCol), oForecastRng.Offset(_iRow + 4 + _iForecastPeriods, _iCol)).Address(False, False, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        ReDim _RngEachScenario(ForecastScenarioArray.GetLength(0) - 1)
        For r = 0 To ForecastScenarioArray.GetLength(0) - 1
            ' Each entry references one scenario's forecast column over all periods, using the
            ' same column arithmetic as _RngEachScenarioName.
            _RngEachScenario(r) = "='" & _wksAnalysis.Name & "'!" & _wksAnalysis.Range(oForecastRng.Offset(_iRow + 4, _iCol + iPastOffset + 1 + r), oForecastRng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + r + iPastOffset + 1)).Address(False, False, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
        Next r

        'Scenario Forecasted values range.
        _RngScenariosChartData = _wksAnalysis.Range(oForecastRng.Offset(_iRow + 4, _iCol), oForecastRng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + ForecastScenarioArray.GetLength(0) + 1))

        'Format the past data values
        If _bPastPeriodsAvailable Then
            ' Entries 1 and 2 cover periods 0 to _iPastPeriods in the period column and the Past
            ' Data column, so the past series lines up with the period labels.
            _PastDataRng(1) = "='" & _wksAnalysis.Name & "'!" & _wksAnalysis.Range(oForecastRng.Offset(_iRow + 4, _iCol), oForecastRng.Offset(_iRow + 4 + _iPastPeriods, _iCol)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
            _PastDataRng(2) = "='" & _wksAnalysis.Name & "'!" & _wksAnalysis.Range(oForecastRng.Offset(_iRow + 4, _iCol + 1), oForecastRng.Offset(_iRow + 4 + _iPastPeriods, _iCol + 1)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

            ' The Past Data column has no market potential, p or q, so its three parameter cells
            ' show "N/A" with the same fill as the scenario parameter cells.
            SetCell(oForecastRng.Offset(_iRow + 1, _iCol + 1), "N/A", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
            oForecastRng.Offset(_iRow + 1, _iCol + 1).Interior.ColorIndex = 36
            SetCell(oForecastRng.Offset(_iRow + 2, _iCol + 1), "N/A", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
            oForecastRng.Offset(_iRow + 2, _iCol + 1).Interior.ColorIndex = 36
            SetCell(oForecastRng.Offset(_iRow + 3, _iCol + 1), "N/A", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
            oForecastRng.Offset(_iRow + 3, _iCol + 1).Interior.ColorIndex = 36
            '================================================================================================================
            'X Values
            '================================================================================================================
            Trace.WriteLine("       Set Past Data range for XValues " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
            For r = 0 To ForecastScenarioArray.GetUpperBound(0)
                ' Seeds the period-0 row of each scenario column (offset r + 2, the scenario
                ' column when past data is shown) with the value in row 2, column 1 of
                ' _rngBassParameters.
                SetCell(oForecastRng.Offset(_iRow + 4, _iCol + r + 2), _rngBassParameters.Cells.Item(2, 1).Value, 10, False, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
            Next r
            SetCell(oForecastRng.Offset(_iRow + 4, _iCol + 1), _rngBassParameters.Cells.Item(2, 1).Value, 10, False, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00") 'last so the total shows the values for the past period as well.
            For r = 0 To _rngBassPastData.Rows.Count() - 1
                ' Column 2 of each _rngBassPastData row goes into the Past Data column starting at
                ' period 1. Example: 3 past rows fill periods 1 to 3.
                SetCell(oForecastRng.Offset(_iRow + 5 + r, _iCol + 1), _rngBassPastData.Cells.Item(r + 1, 2).Value, 10, False, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
            Next r
            '================================================================================================================
            'end X Values
            '================================================================================================================
            _wksAnalysis.Range(oForecastRng.Offset(_iRow + 5 + _rngBassPastData.Rows.Count, _iCol + 1), oForecastRng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + 1)).Interior.ColorIndex = 15
        End If

        '================================================================================================================
        'assign the forecasted values.
        '================================================================================================================

        Dim aMktPotential() As Double
        ' Holds _iForecastPeriods + 1 values. It is passed to each ForecastedValues call and later
        ' written out as the Market Potential column.
        ReDim aMktPotential(_iForecastPeriods)
        Dim bFilled As Boolean = False

        xlApp.ScreenUpdating = True
        Dim pk As Integer
        Dim M As Integer
        Dim i1 As Integer
        Dim vForecast(,) As Object
        Dim oRange As Microsoft.Office.Interop.Excel.Range

        ' bFilled is False at this point, so this branch writes the whole forecast grid in one
        ' Range.Value assignment from a 2-D array. The later bFilled branches write cell by cell
        ' instead.
        If bFilled = False Then
            'use a 2 dimensional array to insert the values for the different periods and different scenarios.
            pk = ForecastScenarioArray.GetUpperBound(0)
            ' Dimensions are (periods, scenarios), matching the rows and columns of oRange, so
            ' element (i1, M) lands in period i1 of scenario M. Example: 10 periods and 3
            ' scenarios gives an 11 by 3 array.
            ReDim vForecast(_iForecastPeriods, pk)

            'create the array of values to be entered
            For M = 0 To pk
                ' Scenario columns 1, 2 and 3 are passed as market potential, p and q. The
                ' returned array is read at indexes 0 to _iForecastPeriods.
                a = ForecastedValues(CDbl(ForecastScenarioArray(M, 1)), CDbl(ForecastScenarioArray(M, 2)), CDbl(ForecastScenarioArray(M, 3)), _iForecastPeriods, aMktPotential)
                For i1 = 0 To _iForecastPeriods
                    vForecast(i1, M) = a(i1)
                Next i1
            Next M
            ' The target block runs from period 0 of the first scenario column to the last period
            ' of the last scenario column. Its size equals vForecast, so no values are dropped or
            ' padded.
            oRange = xlApp.Range(oForecastRng.Offset(_iRow + 4, _iCol + iPastOffset + 1), oForecastRng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iPastOffset + 1 + pk))
            oRange.Value = vForecast
            'Format the range for the forecast values.
            With oRange
                .NumberFormat = "0.00"
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                .Font.Size = 10
                .Activate()
            End With
        End If

        '================================================================================================================
        'loop for all the forecast scenarios
        '================================================================================================================
        Dim iScenarioCnt As Integer
        For r = 0 To ForecastScenarioArray.GetUpperBound(0)
            '================================================================================================================
            'Assign the forecasted values and set the color for the parameter cells
            '================================================================================================================
            If bFilled Then
                a = ForecastedValues(CDbl(ForecastScenarioArray(r, 1)), CDbl(ForecastScenarioArray(r, 2)), CDbl(ForecastScenarioArray(r, 3)), _iForecastPeriods, aMktPotential)
            End If

            ' Market potential is shown with format "0", while p and q use "0.000". Both shades
            ' use colour index 36, like the Past Data "N/A" cells.
            SetCell(oForecastRng.Offset(_iRow + 1, _iCol + r + iPastOffset + 1), CStr(ForecastScenarioArray(r, 1)), 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0")
            oForecastRng.Offset(_iRow + 1, _iCol + r + iPastOffset + 1).Interior.ColorIndex = 36
            SetCell(oForecastRng.Offset(_iRow + 2, _iCol + r + iPastOffset + 1), CStr(ForecastScenarioArray(r, 2)), 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
            oForecastRng.Offset(_iRow + 2, _iCol + r + iPastOffset + 1).Interior.ColorIndex = 36
            SetCell(oForecastRng.Offset(_iRow + 3, _iCol + r + iPastOffset + 1), CStr(ForecastScenarioArray(r, 3)), 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
            oForecastRng.Offset(_iRow + 3, _iCol + r + iPastOffset + 1).Interior.ColorIndex = 36

            'add the loop values
            If bFilled Then
                For iScenarioCnt = 0 To _iForecastPeriods
                    SetCell(oForecastRng.Offset(_iRow + iScenarioCnt + 4, _iCol + r + iPastOffset + 1), CStr(a(iScenarioCnt)), 10, False, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next iScenarioCnt
            End If

            ' Only after the last scenario does the loop write the Market Potential column, one
            ' column right of the last scenario.
            If r = ForecastScenarioArray.GetUpperBound(0) Then
                ' Element 0 of aMktPotential is replaced by the last scenario's market potential
                ' before the column is written, so period 0 shows that value.
                aMktPotential(0) = ForecastScenarioArray(r, 1)
                For iScenarioCnt = 0 To _iForecastPeriods
                    SetCell(oForecastRng.Offset(_iRow + iScenarioCnt + 4, _iCol + ForecastScenarioArray.GetUpperBound(0) + iPastOffset + 2), CStr(aMktPotential(iScenarioCnt)), 10, False, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next iScenarioCnt
                SetCell(oForecastRng.Offset(_iRow + 0, _iCol + r + iPastOffset + 2), "Market Potential", 10, True, False, 0, False, True, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
                For iScenarioCnt = 1 To 3
                    oForecastRng.Offset(_iRow + iScenarioCnt, _iCol + r + iPastOffset + 2).Interior.ColorIndex = 15
                    oForecastRng.Offset(_iRow + iScenarioCnt, _iCol + r + iPastOffset + 2).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
                Next iScenarioCnt
            End If
        Next r

        ' Moves the cursor down by _iForecastPeriods + 3 from the header row. Example: with 10
        ' periods _iRow goes from 2 to 15.
        _iRow += _iForecastPeriods + 3
        '================================================================================================================
        'Create and format the detailed sensitivity analysis 
        '================================================================================================================
        If _bVaryParameters Then
            For r = 0 To ForecastScenarioArray.GetUpperBound(0)
                ' Each sensitivity block gets the same B2 anchor and the scenario's name, market
                ' potential, p and q. _iRow then advances by the same step before the next
                ' scenario.
                FormatSensitivityAnalysis(oForecastRng, ForecastScenarioArray(r, 0), CDbl(ForecastScenarioArray(r, 1)), CDbl(ForecastScenarioArray(r, 2)), CDbl(ForecastScenarioArray(r, 3)))
                _iRow += _iForecastPeriods + 3
            Next r
        End If
    End Sub

#End Region 'Partial Private Methods
End Class
